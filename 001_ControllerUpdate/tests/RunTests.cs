/*
 * Runs the program twice: the first run meets an out-of-date driver and exits with RESTART, and
 * the second resumes at the saved step and finishes. The test reads what each run did from the
 * shell commands logged to the CMD_LOG file.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using RemoteVerup;
using Xunit;

namespace ControllerUpdate.Tests
{
    /// <summary>
    /// Starts ControllerUpdate.exe as the controller does, from a copy of the program in a
    /// controller root of the test's own, with a registry of its own.
    /// </summary>
    public class RunTests
    {
        /// <summary>
        /// A random name gives each test instance its own controller root; the program copied to
        /// root\verup then sees root as FzRootDir.
        /// </summary>
        readonly string root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        readonly string log = Path.GetTempFileName();

        static void CopyFolder(string src, string dest)
        {
            Directory.CreateDirectory(dest);
            foreach (string file in Directory.GetFiles(src))
            {
                File.Copy(file, Path.Combine(dest, Path.GetFileName(file)));
            }
            foreach (string folder in Directory.GetDirectories(src))
            {
                CopyFolder(folder, Path.Combine(dest, Path.GetFileName(folder)));
            }
        }

        int Run(params string[] args)
        {
            var info = new ProcessStartInfo("mono", "ControllerUpdate.exe " + string.Join(" ", args));
            info.UseShellExecute = false;
            info.WorkingDirectory = Path.Combine(root, "verup");
            info.EnvironmentVariables["CMD_LOG"] = log;
            // MONO_REGISTRY_PATH and HOME point Mono's registry and the user folder into root, so
            // the values written by reg add stay with this test.
            info.EnvironmentVariables["MONO_REGISTRY_PATH"] = Path.Combine(root, "registry");
            info.EnvironmentVariables["HOME"] = root;
            using (Process process = Process.Start(info))
            {
                if (!process.WaitForExit(60000))
                {
                    // A run that hangs is ended with the helper that it started.
                    process.Kill();
                    // pkill -f matches whole command lines, so it ends every process whose command
                    // line contains the verup folder path.
                    Process.Start("pkill", "-f " + info.WorkingDirectory).WaitForExit();
                }
                // After Kill the process may not have exited yet, and ExitCode can only be read
                // once it has.
                process.WaitForExit();
                return process.ExitCode;
            }
        }

        [Fact]
        public void UpdateRestartsForTheDriversAndGoesOnAfterTheRestart()
        {
            string verup = Path.Combine(root, "verup");
            CopyFolder(Common.ApplicationDir, verup);
            Directory.CreateDirectory(Path.Combine(verup, "Drivers", "Camera"));
            // Camera.sys is bundled with no installed copy, so the driver check finds an update
            // and takes the restart path.
            File.WriteAllText(Path.Combine(verup, "Drivers", "Camera", "Camera.sys"), "camera");
            var setting = Path.Combine(verup, "ControllerUpdate.ini");

            Assert.Equal((int)APPRESULT.RESTART, Run("FH", "/nowait"));
            Assert.Equal(PROCSTATE.UPDATE_DRIVERS, StateBase.ReadStatus(new IniFile(setting, Encoding.Unicode)));
            Assert.Equal(new[] { "fbwfmgr /disable", "shutdown /r /t 0" }, File.ReadAllLines(log));

            File.WriteAllText(log, "");
            // The arguments in other cases still mean FH and no-wait. SUCCESS with a saved INITIAL
            // shows the run reached the last step.
            Assert.Equal((int)APPRESULT.SUCCESS, Run("fh", "/NOWAIT"));
            Assert.Equal(PROCSTATE.INITIAL, StateBase.ReadStatus(new IniFile(setting, Encoding.Unicode)));
            string[] commands = File.ReadAllLines(log);
            // Logged words lose their quotes unless they are empty or contain a space. The temp
            // paths contain none, so this line is unquoted, while the start line keeps its "".
            Assert.Equal("pnputil -i -a " + Path.Combine(verup, "Drivers", "Camera", "Camera.inf"), commands[0]);
            Assert.Contains("reg add HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\services\\wuauserv /v start /t REG_DWORD /d 3 /f", commands);
            Assert.Contains("fbwfmgr /enable", commands);
            Assert.Equal("start \"\" " + Path.Combine(verup, "startup.lnk"), commands[commands.Length - 1]);
        }
    }
}
