using System;
using System.Diagnostics;
using System.IO;
using System.ServiceProcess;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using System.Security.Principal;

namespace ControllerUpdate
{
    public static class OSManager
    {
        public const uint ERROR_SUCCESS = 0;

        [DllImport("pdh.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern UInt32 PdhOpenQuery(
            String szDataSource,
            IntPtr dwUserData,
            out IntPtr phQuery);

        [DllImport("pdh.dll", SetLastError = true)]
        public static extern UInt32 PdhCloseQuery(
            IntPtr hQuery);
            
        [DllImport("pdh.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern UInt32 PdhAddCounter(
            IntPtr hQuery, 
            String szFullCounterPath, 
            IntPtr dwUserData, 
            out IntPtr phCounter);
        
        internal const uint S_OK = 0;
            
        internal const int SHERB_NOCONFIRMATION = 0x00000001;
        internal const int SHERB_NOPROGRESSUI = 0x00000002;
        internal const int SHERB_NOSOUND = 0x00000004;
        
        [DllImport("shell32.dll", CharSet = CharSet.Auto)]
        internal static extern uint SHEmptyRecycleBin(IntPtr hWnd, string pszRootPath, uint dwFlags);
        
        /// <summary>
        /// Only FHL, FH2 and FHV7 are checked. Returns true when the counter for drive M: cannot be
        /// added, which UpdateOsSettings treats as a reason to rebuild the counters.
        /// </summary>
        public static bool CheckPerformanceCounter(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FHL && Common.GetControllerType() != HARDTYPE.FH2 && Common.GetControllerType() != HARDTYPE.FHV7)
            {
                return false;
            }

            IntPtr hQuery;
            UInt32 ret;
            PdhOpenQuery(
                null,
                IntPtr.Zero,
                out hQuery);

            IntPtr hCounter;
            bool isUpdate = true;
            ret = PdhAddCounter(hQuery, "\\LogicalDisk(M:)\\Avg. Disk Bytes/Transfer", IntPtr.Zero, out hCounter);
            if (ret == ERROR_SUCCESS)
            {
                isUpdate = false;
            }

            PdhCloseQuery(hQuery);

            return isUpdate;
        }

        /// <summary>
        /// Returns true when the layer driver value is missing or is not kbd106.dll, compared
        /// case-insensitively; a registry read error counts as no update.
        /// </summary>
        public static bool CheckScreenKeyboard(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FH && Common.GetControllerType() != HARDTYPE.FHL)
            {
                return false;
            }

            try
            {
                object regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\i8042prt\\Parameters", "LayerDriver JPN", "");
                if (regValue == null || String.Compare((string)regValue, "kbd106.dll", true) != 0)
                {
                    return true;
                }
            }
            catch (Exception)
            {
            }
            return false;
        }
        public static void UpdateScreenKeyboard(IniFile setting)
        {
            CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\i8042prt\\Parameters\" /v \"LayerDriver JPN\" /t REG_SZ /d kbd106.dll /f");
        }
      
        /// <summary>
        /// The package is only wanted when its folder is shipped and no DialogFilter process is
        /// running.
        /// </summary>
        public static bool CheckDialogFilter(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FH && Common.GetControllerType() != HARDTYPE.FHL)
            {
                return false;
            }

            string targetDir = Path.Combine(Common.ApplicationDir, "Drivers\\DialogFilter");
            if (! Directory.Exists(targetDir)){
                return false;
            }
            Process[] processes = Process.GetProcessesByName("DialogFilter");
            if (processes != null && processes.Length >= 1)
            {
                return false;
            }

            return true;
        }
        public static void UpdateDialogFilter(IniFile setting)
        {
            string cabPath = Path.Combine(Common.ApplicationDir, "Drivers\\DialogFilter\\winemb-dialog-filter.cab");
            string command = string.Format("DISM /online /Add-Package /PackagePath:\"{0}\" /NoRestart", cabPath);
            CommandExecute(command);
        }

        /// <summary>
        /// The configuration list is copied only when it is missing, as CheckDialogFilterSetting
        /// decides.
        /// </summary>
        public static void UpdateDialogFilterSetting(IniFile setting)
        {
            if (!Directory.Exists("C:\\ProgramData\\Microsoft\\DialogFilter"))
            {
                Directory.CreateDirectory("C:\\ProgramData\\Microsoft\\DialogFilter");
            }
            string source = Path.Combine(Common.ApplicationDir, "Drivers\\DialogFilter\\ConfigurationList.xml");
            FileManager.CopyFile(source, "C:\\ProgramData\\Microsoft\\DialogFilter\\ConfigurationList.xml");
        }

        public static bool CheckDialogFilterSetting(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FH && Common.GetControllerType() != HARDTYPE.FHL)
            {
                return false;
            }

            string targetDir = Path.Combine(Common.ApplicationDir, "Drivers\\DialogFilter");
            if (! Directory.Exists(targetDir)){
                return false;
            }
            if (File.Exists("C:\\ProgramData\\Microsoft\\DialogFilter\\ConfigurationList.xml")){
                return false;
            }

            return true;
        }

        /// <summary>
        /// True when the bundled FH-Lite.exe exists and differs from the installed copy.
        /// </summary>
        public static bool CheckFhLiteUpdate(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FHL)
            {
                return false;
            }
            string litePath = Path.Combine(Common.ApplicationDir, "Drivers\\FH-Lite.exe");
            string destLitePath = Path.Combine(Common.FzRootDir, "FH-Lite.exe");

            if (!File.Exists(litePath))
            {
                return false;
            }

            return !FileManager.CompareFile(litePath, destLitePath, true);
        }

        /// <summary>
        /// Each StopLog key can be turned off one by one; all default to true. Any read error,
        /// including a missing value that fails the cast, is taken to mean an update is needed.
        /// </summary>
        public static bool CheckRegistory(IniFile setting)
        {
            try
            {
                object regValue = null;

                // The expected values here must match the values UpdateRegistory writes, or the
                // update would be reported as pending on every run.
                if (setting.ReadBool("StopLog", "Enable", true))
                {
                    if (setting.ReadBool("StopLog", "EventlogService", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\Eventlog", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x3)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "ThumbnailCache", true))
                    {
                        regValue = Registry.GetValue("HKEY_CURRENT_USER\\Software\\Microsoft\\Windows\\CurrentVersion\\Policies\\Explorer", "NoThumbnailCache", 0xff);
                        if (regValue == null || (int)regValue != 0x4)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "CircularKernelContextLogger", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\Circular Kernel Context Logger", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "WdiContextLog", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\WdiContextLog", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "UBPM", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\UBPM", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "NtfsLog", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\NtfsLog", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "EventLogSystem", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\EventLog-System", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x1)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "EventLogSecurity", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\EventLog-Security", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "EventLogApplication", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\EventLog-Application", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "DiagLog", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\DiagLog", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "Audio", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\Audio", "start", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    if (setting.ReadBool("StopLog", "WUDF", true))
                    {
                        regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows NT\\CurrentVersion\\WUDF", "LogEnable", 0xff);
                        if (regValue == null || (int)regValue != 0x0)
                        {
                            return true;
                        }
                    }

                    // The wuauserv and W32Time checks run whenever StopLog is enabled; they have
                    // no switch of their own.
                    regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\services\\wuauserv", "start", 0xff);
                    if (regValue == null || (int)regValue != 0x3)
                    {
                        return true;
                    }

                    // A missing W32Time key gives null here, which throws and is caught as needing
                    // an update.
                    regValue = Registry.GetValue("HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\W32Time\\Parameters", "Type", "");
                    if (String.Compare(regValue.ToString(), "NoSync", true) != 0)
                    {
                        return true;
                    }

                }

            }
            catch
            {
                return true;
            }

            return false;
        }


        /// <summary>
        /// Values are written to ControlSet001, ControlSet002 and CurrentControlSet, so the change
        /// holds whichever control set is loaded next. CheckRegistory only reads CurrentControlSet.
        /// </summary>
        public static void UpdateRegistory(IniFile setting)
        {
            try
            {
                if (setting.ReadBool("StopLog", "Enable", true))
                {
                    if (setting.ReadBool("StopLog", "EventlogService", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\Eventlog\" /v start /t REG_DWORD /d 3 /f");
                    }

                    if (setting.ReadBool("StopLog", "ThumbnailCache", true))
                    {
                        CommandExecute("reg add \"HKEY_CURRENT_USER\\Software\\Microsoft\\Windows\\CurrentVersion\\Policies\\Explorer\"  /v NoThumbnailCache /t REG_DWORD /d 4 /f");
                    }

                    // ReadyBoot is written here but is not checked, so on its own it never
                    // triggers an update.
                    if (setting.ReadBool("StopLog", "ReadyBoot", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\ReadyBoot\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\ReadyBoot\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\ReadyBoot\" /v start /t REG_DWORD /d 0 /f");

                    }

                    if (setting.ReadBool("StopLog", "CircularKernelContextLogger", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\Circular Kernel Context Logger\"  /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\Circular Kernel Context Logger\"  /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\Circular Kernel Context Logger\"  /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "WdiContextLog", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\WdiContextLog\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\WdiContextLog\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\WdiContextLog\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "UBPM", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\UBPM\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\UBPM\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\UBPM\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "NtfsLog", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\NtfsLog\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\NtfsLog\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\NtfsLog\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "EventLogSystem", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\EventLog-System\" /v start /t REG_DWORD /d 1 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\EventLog-System\" /v start /t REG_DWORD /d 1 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\EventLog-System\" /v start /t REG_DWORD /d 1 /f");
                    }

                    if (setting.ReadBool("StopLog", "EventLogSecurity", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\EventLog-Security\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\EventLog-Security\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\EventLog-Security\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "EventLogApplication", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\EventLog-Application\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\EventLog-Application\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\EventLog-Application\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "DiagLog", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\DiagLog\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\DiagLog\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\DiagLog\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "Audio", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Control\\WMI\\Autologger\\Audio\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Control\\WMI\\Autologger\\Audio\" /v start /t REG_DWORD /d 0 /f");
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Control\\WMI\\Autologger\\Audio\" /v start /t REG_DWORD /d 0 /f");
                    }

                    if (setting.ReadBool("StopLog", "WUDF", true))
                    {
                        CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SOFTWARE\\Microsoft\\Windows NT\\CurrentVersion\\WUDF\" /v LogEnable /t REG_DWORD /d 0 /f");
                    }

                    CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\services\\wuauserv\" /v start /t REG_DWORD /d 3 /f");
                    CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\services\\wuauserv\" /v start /t REG_DWORD /d 3 /f");
                    CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\services\\wuauserv\" /v start /t REG_DWORD /d 3 /f");

                    // Removing these scheduled tasks is not checked either; it only happens when
                    // some checked value is off.
                    CommandExecute("schtasks /delete /tn \"\\Microsoft\\Windows\\Registry\\RegIdleBackup\" /f");

                    CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet001\\Services\\W32Time\\Parameters\" /v Type /t REG_SZ /d NoSync /f");
                    CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\ControlSet002\\Services\\W32Time\\Parameters\" /v Type /t REG_SZ /d NoSync /f");
                    CommandExecute("reg add \"HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\W32Time\\Parameters\" /v Type /t REG_SZ /d NoSync /f");

                    CommandExecute("schtasks /delete /tn \"\\Microsoft\\Windows\\Time Synchronization\\SynchronizeTime\" /f");
                    
                }

            }
            catch
            {
            }
        }

        /// <summary>
        /// Running FH-Lite processes are stopped and waited for first, so the file is not locked
        /// while it is copied.
        /// </summary>
        public static void UpdateFhLiteExe(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FHL)
            {
                return;
            }

            Process[] procs = Process.GetProcessesByName("FH-Lite");
            foreach (Process proc in procs)
            {
                proc.Kill();
                proc.WaitForExit();
            }

            string litePath = Path.Combine(Common.ApplicationDir, "Drivers\\FH-Lite.exe");
            string destLitePath = Path.Combine(Common.FzRootDir, "FH-Lite.exe");
            FileManager.CopyFile(litePath, destLitePath);
        }

        /// <summary>
        /// An empty root path is passed, and the flags suppress the confirmation, progress window
        /// and sound.
        /// </summary>
        public static bool EmptyRecycleBin()
        {
            return (S_OK == SHEmptyRecycleBin(IntPtr.Zero, "", SHERB_NOCONFIRMATION | SHERB_NOPROGRESSUI | SHERB_NOSOUND));
        }

        /// <summary>
        /// Only FH and FHL are checked; the first item found ends the check.
        /// </summary>
        public static bool CheckOsUpdate(IniFile setting)
        {

            if (Common.GetControllerType() != HARDTYPE.FH && Common.GetControllerType() != HARDTYPE.FHL)
            {
                return false;
            }
            if (CheckScreenKeyboard(setting))
            {
                return true;
            }
            if (CheckPerformanceCounter(setting))
            {
                return true;
            }
            if (CheckDialogFilter(setting))
            {
                return true;
            }
            if (CheckDialogFilterSetting(setting))
            {
                return true;
            }
            if (CheckRegistory(setting))
            {
                return true;
            }
            return false;
        }

        public static bool IsUpdated(IniFile setting)
        {
            return !CheckOsUpdate(setting);
        }


        /// <summary>
        /// Each part is applied only when its own check reports it as needed, so running this again
        /// does no extra work.
        /// </summary>
        public static void UpdateOsSettings(IniFile setting)
        {
            if (Common.GetControllerType() != HARDTYPE.FH && Common.GetControllerType() != HARDTYPE.FHL)
            {
                return;
            }

            if (CheckScreenKeyboard(setting))
            {
                UpdateScreenKeyboard(setting);
            }

            if (CheckPerformanceCounter(setting))
            {
                CommandExecute("lodctr.exe /R");
            }

            if (CheckDialogFilter(setting))
            {
                UpdateDialogFilter(setting);
            }

            if (CheckDialogFilterSetting(setting))
            {
                UpdateDialogFilterSetting(setting);
            }

            if (CheckRegistory(setting))
            {
                UpdateRegistory(setting);
            }

        }

        /// <summary>
        /// Runs a command through cmd /c, hidden, and waits for it to finish. The exit code is
        /// ignored.
        /// </summary>
        public static void CommandExecute(string command)
        {
            System.Diagnostics.ProcessStartInfo processInfo = new System.Diagnostics.ProcessStartInfo();
            // When the sysnative path exists, a 32-bit process uses it to start the 64-bit
            // cmd.exe, so reg and DISM see the native registry and system instead of the
            // redirected ones.
            if (File.Exists(Environment.GetEnvironmentVariable("ComSpec").Replace("system32", "sysnative")))
            {
                processInfo.FileName = Environment.GetEnvironmentVariable("ComSpec").Replace("system32", "sysnative");
            }
            else
            {
                processInfo.FileName = Environment.GetEnvironmentVariable("ComSpec");
            }
            processInfo.CreateNoWindow = true;
            processInfo.Arguments = "/c " + command;
            // On OS major version 6 and above the command is started with the runas verb to ask
            // for elevation.
            if (Environment.OSVersion.Version.Major >= 6)
            {
                processInfo.Verb = "runas";

            }
            using (System.Diagnostics.Process process = System.Diagnostics.Process.Start(processInfo))
            {
                process.WaitForExit();
            }
        }
    }
}
