using System;
using System.ComponentModel;
using System.IO;
using System.Reflection;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace ControllerUpdate
{
    static class Program
    {
        const string SETTING_FILE = "ControllerUpdate.ini";

        static System.Diagnostics.Process process = null;

        /// <summary>
        /// アプリケーションのメイン エントリ ポイントです。
        /// </summary>
        [STAThread]
        static int Main(string[] args)
        {
            // When the executable for the FHL model is present and no "no wait" argument is given,
            // start is held back for 12 seconds.
            if (! Common.IsNoWait(args)){
                if (Common.ExistFhLiteExe()){
                    Thread.Sleep(12 * 1000);
                }
            }

            Common.CommandLine = args;
            AppDomain.CurrentDomain.UnhandledException +=
                new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            string path;

            // On these controller types a helper process is started to close dialog windows while
            // the update runs, and it is killed once the form closes.
            if (Common.GetControllerType() == HARDTYPE.FH || Common.GetControllerType() == HARDTYPE.FHL
                || Common.GetControllerType() == HARDTYPE.FH2 || Common.GetControllerType() == HARDTYPE.FHV7)
            {
                path = System.IO.Path.Combine(Common.ApplicationDir, "CloseDialogWindow.exe");
                process = System.Diagnostics.Process.Start(path);
            }

            BackgroundWorker bw = new BackgroundWorker();
            bw.DoWork += new DoWorkEventHandler(background_DoWork);
            // The form drives the background worker; the step loop runs in background_DoWork. A
            // step that throws ends the run as an unhandled exception does.
            ProgressForm form = new ProgressForm(bw, null);
            form.WorkCompleted += (sender, e) => { if (e.Error != null) CurrentDomain_UnhandledException(sender, new UnhandledExceptionEventArgs(e.Error, true)); };
            Application.Run(form);

            if (process != null)
            {
                process.Kill();
            }

            // The exit code is whatever the steps stored in Common.ApplicationResult.
            return (int)Common.ApplicationResult;
        }

        static void background_DoWork(object sender, DoWorkEventArgs e)
        {
            BackgroundWorker worker = sender as BackgroundWorker;

            // The settings file is looked up next to the executable, not in the current directory.
            string location = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()[0].FullyQualifiedName);
            string settingPath = System.IO.Path.Combine(location, SETTING_FILE);
            IniFile setting = new IniFile(settingPath, Encoding.Unicode);
            string lang = setting.ReadString("Setting", "lang", "Japanese");
            MessageManager.SetLanguage(lang);

            PROCSTATE state = StateBase.ReadStatus(setting);
            StateBase procstate = StateBase.CreateInstance(state);
   
            // Each step reports its progress before it runs, so the form shows what is in
            // progress, not what has finished.
            while (procstate != null)
            {
                worker.ReportProgress(procstate.ProgressPercentage, new ProgressState(procstate.ProgressTitle,  procstate.ProgressText));
                procstate = procstate.execute(setting);
            }

        }

        /// <summary>
        /// Any unhandled exception shows its message and ends the process with exit code 1, even if
        /// showing the message fails; the helper process is killed before the exit.
        /// </summary>
        static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            try
            {
                Exception ex = (Exception)e.ExceptionObject;
                MessageBox.Show(ex.Message, "エラー");
            }
            finally
            {
                if (process != null)
                {
                    process.Kill();
                }
                Environment.Exit(1);
            }
        }
    }
}
