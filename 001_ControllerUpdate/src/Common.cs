using System;
using System.IO;
using System.Reflection;

namespace ControllerUpdate
{
    public enum HARDTYPE
    {
        FZ,
        FH,
        FHL,
        FH2,
        FHV7
    }

    /// <summary>
    /// The steps in the order of StateBase.CreateInstance; the number is what the settings file
    /// saves, and a missing one gives INITIAL.
    /// </summary>
    public enum PROCSTATE
    {
        INITIAL = 0,
        CHECK_DRIVER_STATE,
        UPDATE_FBWF_STATE,
        UPDATE_DRIVERS,
        UPDATE_TMDRIVER,
        UPDATE_OSSETTING,
        RESTORE_FBWF_STATE,
        RESTART_VERUP,
        SILENT_INSTALL,
        UPDATE_FPGA,
        CHECK_UPDATEFPGA,
        UPDATE_FHLITE,
        UPDATE_BIOS
    }

    /// <summary>
    /// The exit code of the run; 1 is left to the unhandled exception handler.
    /// </summary>
    public enum APPRESULT
    {
        SUCCESS = 0,
        RESTART = 2
    }

    public static class Common
    {
        /// <summary>
        /// The arguments of the run, set by Main.
        /// </summary>
        public static string[] CommandLine { get; set; } = new string[0];

        public static APPRESULT ApplicationResult { get; set; }

        public static bool IsNoWait(string[] args)
        {
            return Array.Exists(args, arg => String.Compare(arg, "/nowait", true) == 0);
        }

        public static string ApplicationDir
        {
            get { return Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName); }
        }

        /// <summary>
        /// The update is shipped in a folder of the controller software's root, e.g. root\verup.
        /// </summary>
        public static string FzRootDir
        {
            get { return Path.GetDirectoryName(ApplicationDir); }
        }

        public static bool ExistFhLiteExe()
        {
            return File.Exists(Path.Combine(FzRootDir, "FH-Lite.exe"));
        }

        /// <summary>
        /// The type named by an argument, in any case; FZ when none is.
        /// </summary>
        public static HARDTYPE GetControllerType()
        {
            foreach (string arg in CommandLine)
            {
                foreach (HARDTYPE type in Enum.GetValues(typeof(HARDTYPE)))
                {
                    if (String.Compare(arg, type.ToString(), true) == 0)
                    {
                        return type;
                    }
                }
            }
            return HARDTYPE.FZ;
        }
    }
}
