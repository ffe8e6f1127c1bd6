/*
 * Runs single steps in the test process with files bundled under ApplicationDir\Drivers and
 * written under FzRootDir. Each test checks the next step returned, the step saved in a temporary
 * settings file and the commands logged to CMD_LOG. xUnit makes a new instance for each test, so
 * every test gets its own empty log and settings file, and the constructor resets Common's static
 * state.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using RemoteVerup;
using Xunit;

namespace ControllerUpdate.Tests
{
    /// <summary>
    /// Runs the steps in this process, with the update shipped in the folder of the test (the
    /// program's ApplicationDir) and the controller's root above it; each test removes what it made.
    /// </summary>
    public class StepTests : IDisposable
    {
        readonly string log = Path.GetTempFileName();
        readonly IniFile setting = new IniFile(Path.GetTempFileName(), Encoding.Unicode);

        public StepTests()
        {
            Environment.SetEnvironmentVariable("CMD_LOG", log);
            // CommandLine and ApplicationResult are static and outlive a test, so each test starts
            // as FH with SUCCESS.
            Common.CommandLine = new[] { "FH" };
            Common.ApplicationResult = APPRESULT.SUCCESS;
        }

        static string Bundle(string content, params string[] path)
        {
            // Example: Bundle("dio", "FPGA", "Dio.bin") writes "dio" to
            // ApplicationDir\Drivers\FPGA\Dio.bin, creating the folders, which is where the
            // managers look for bundled files.
            string file = Path.Combine(Common.ApplicationDir, "Drivers", Path.Combine(path));
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, content);
            return file;
        }

        static string Root(string path)
        {
            return Path.Combine(Common.FzRootDir, path);
        }

        string[] Commands()
        {
            return File.ReadAllLines(log);
        }

        /// <summary>
        /// Closes each message box that the step shows, as the operator would, and gives their captions.
        /// </summary>
        static string[] Answering(Action step)
        {
            var captions = new System.Collections.Concurrent.ConcurrentQueue<string>();
            bool done = false;
            var watcher = new Thread(() =>
            {
                while (!done)
                {
                    // ToArray takes a snapshot, because closing a form changes OpenForms while it
                    // is being enumerated.
                    foreach (Form box in Application.OpenForms.Cast<Form>().ToArray())
                    {
                        if (box.IsHandleCreated && box.Visible)
                        {
                            // A form may only be used from the thread that created it, so its
                            // caption is read and the form closed through Invoke.
                            box.Invoke(new Action(() =>
                            {
                                captions.Enqueue(box.Text);
                                box.Close();
                            }));
                        }
                    }
                    Thread.Sleep(100);
                }
            });
            watcher.Start();
            step();
            done = true;
            watcher.Join();
            return captions.ToArray();
        }

        [Fact]
        public void OsSettingsWrittenByTheUpdateSatisfyTheCheck()
        {
            Assert.True(OSManager.CheckOsUpdate(setting));
            Assert.IsType<StateRestoreFbwf>(new StateUpdateOs().execute(setting));
            Assert.Contains("reg add HKEY_LOCAL_MACHINE\\SYSTEM\\CurrentControlSet\\Services\\Eventlog /v start /t REG_DWORD /d 3 /f", Commands());
            // The same check turns false after the step, so the commands the step ran produced
            // what the check looks for.
            Assert.False(OSManager.CheckOsUpdate(setting));
            Assert.Equal(PROCSTATE.RESTORE_FBWF_STATE, StateBase.ReadStatus(setting));
        }

        [Fact]
        public void SilentInstallRunsEachPackageInTurn()
        {
            // b.msi is made before a.msi and readme.txt is no package, so the expected order and
            // count show both the sort and the *.msi filter.
            string b = Bundle("b", "SilentInstall", "b.msi");
            string a = Bundle("a", "SilentInstall", "a.msi");
            Bundle("", "SilentInstall", "readme.txt");
            Assert.IsType<StateFpgaUpdate>(new StateSilentInstall().execute(setting));
            Assert.Equal(new[] { "msiexec /i " + a + " /quiet /norestart", "msiexec /i " + b + " /quiet /norestart" }, Commands());
        }

        [Fact]
        public void FpgaUpdateWritesTheImagesAndTheCheckAfterItFindsAFailedWrite()
        {
            MessageManager.SetLanguage("Japanese");
            string dio = Bundle("dio", "FPGA", "Dio.bin");
            string cam = Bundle("cam", "FPGA", "Cam.bin");
            Bundle("fhv", "FPGA", "Fhv.bin");
            // On FH only Dio and Cam are written; Fhv.bin is bundled but gets no copy.
            Assert.IsType<StateCheckFpgaUpdate>(new StateFpgaUpdate().execute(setting));
            Assert.True(FileManager.CompareFile(dio, Root(Path.Combine("FPGA", "Dio.bin")), true));
            Assert.True(FileManager.CompareFile(cam, Root(Path.Combine("FPGA", "Cam.bin")), true));
            Assert.False(File.Exists(Root(Path.Combine("FPGA", "Fhv.bin"))));
            StateBase next = null;
            Assert.Empty(Answering(() => next = new StateCheckFpgaUpdate().execute(setting)));
            Assert.IsType<StateUpdateLiteExe>(next);

            // A write that fails leaves the image out of date, and the check says so.
            File.WriteAllText(dio, "dio 2");
            // With a file named FPGA in place of the folder, creating the folder in CopyFile
            // fails, so the new Dio image is not written and the step still returns normally.
            Directory.Delete(Root("FPGA"), true);
            File.WriteAllText(Root("FPGA"), "not a folder");
            new StateFpgaUpdate().execute(setting);
            // The check shows one box, captioned Error, yet still moves on and saves
            // UPDATE_FHLITE.
            Assert.Equal(new[] { "Error" }, Answering(() => next = new StateCheckFpgaUpdate().execute(setting)));
            Assert.Equal("FPGAの更新に失敗しました。", MessageManager.GetText("MainForm", "FpgaInstallFail"));
            Assert.IsType<StateUpdateLiteExe>(next);
            Assert.Equal(PROCSTATE.UPDATE_FHLITE, StateBase.ReadStatus(setting));
        }

        [Fact]
        public void FhLiteIsCopiedToTheRootOnFhl()
        {
            Common.CommandLine = new[] { "fhl" };
            string lite = Bundle("lite", "FH-Lite.exe");
            Assert.IsType<StateBIOSUpdate>(new StateUpdateLiteExe().execute(setting));
            Assert.True(FileManager.CompareFile(lite, Root("FH-Lite.exe"), true));
        }

        [Fact]
        public void BiosUpdateRestartsOnlyWhenTheBiosDiffers()
        {
            // No recorded image exists yet, so the BIOS tool runs with the image path, the PC
            // restarts, and the step returns null after saving RESTART_VERUP.
            string image = Bundle("bios", "BIOS", "BIOS.bin");
            Assert.Null(new StateBIOSUpdate().execute(setting));
            Assert.Equal(APPRESULT.RESTART, Common.ApplicationResult);
            Assert.Equal(PROCSTATE.RESTART_VERUP, StateBase.ReadStatus(setting));
            string tool = Path.Combine(Common.ApplicationDir, "Drivers", "BIOS", "BiosUpdate.exe");
            Assert.Equal(new[] { tool + " " + image, "shutdown /r /t 0" }, Commands());

            // The first run recorded the image, so the BIOS is now current: no command runs and
            // the step goes straight to the last step.
            Assert.IsType<StateRestartVerup>(new StateBIOSUpdate().execute(setting));
            Assert.Equal(2, Commands().Length);
        }

        [Fact]
        public void TpmDriverIsInstalledWhenOutOfDateOrAskedFor()
        {
            // No TPM.sys is bundled and TM_ReInstall defaults to false, so nothing runs.
            new StateUpdateTMDrivers().execute(setting);
            Assert.Empty(Commands());

            setting.WriteInt("Setting", "TM_ReInstall", 1);
            Assert.IsType<StateUpdateOs>(new StateUpdateTMDrivers().execute(setting));
            string inf = Path.Combine(Common.ApplicationDir, "Drivers", "TPM", "TPM.inf");
            Assert.Equal(new[] { "pnputil -i -a " + inf }, Commands());

            setting.WriteInt("Setting", "TM_ReInstall", 0);
            // A bundled TPM.sys with no installed copy makes CheckTPMDriver report a mismatch, so
            // the driver check takes the restart path. The TPM step then installs again, for two
            // logged commands in all.
            Bundle("tpm", "TPM", "TPM.sys");
            Assert.NotEqual((int)OSManager.ERROR_SUCCESS, DriverManager.CheckTPMDriver());
            Assert.IsType<StateUpdateFbwf>(new StateCheckDriver().execute(setting));
            new StateUpdateTMDrivers().execute(setting);
            Assert.Equal(2, Commands().Length);
        }

        [Fact]
        public void FhvHasItsOwnFpgaImages()
        {
            Bundle("dio", "FPGA", "Dio.bin");
            Bundle("fhv", "FPGA", "Fhv.bin");
            Assert.True(FpgaManager.CheckDioFpgaUpdate());
            Assert.False(FpgaManager.CheckFhvFpgaUpdate());
            // Switching to FHV7 swaps which images count, and FhvSdu, not being bundled, is not
            // due.
            Common.CommandLine = new[] { "FHV7" };
            Assert.False(FpgaManager.CheckDioFpgaUpdate());
            Assert.True(FpgaManager.CheckFhvFpgaUpdate());
            Assert.False(FpgaManager.CheckFhvSduUpdate());
        }

        public void Dispose()
        {
            foreach (string folder in new[] { Path.Combine(Common.ApplicationDir, "Drivers"), Root("FPGA"), Root("BIOS") })
            {
                if (Directory.Exists(folder))
                {
                    Directory.Delete(folder, true);
                }
            }
            // The failed-write test leaves FPGA behind as a file rather than a folder; File.Delete
            // does nothing when the file is missing.
            File.Delete(Root("FPGA"));
            File.Delete(Root("FH-Lite.exe"));
        }
    }
}
