/*
 * Runs msiexec quietly on each .msi package shipped in Drivers\SilentInstall, then saves and
 * returns UPDATE_FPGA.
 */
using System;
using System.IO;

namespace ControllerUpdate
{
    class StateSilentInstall : StateBase
    {
        /// <summary>
        /// Installs each package of Drivers\SilentInstall, in the order of their names.
        /// </summary>
        public override StateBase execute(IniFile setting)
        {
            string folder = Path.Combine(Common.ApplicationDir, "Drivers", "SilentInstall");
            // A missing folder means there is nothing to install, and the step still advances.
            if (Directory.Exists(folder))
            {
                string[] packages = Directory.GetFiles(folder, "*.msi");
                // All the paths share one folder, so sorting them orders them by file name: b.msi
                // and a.msi run as a.msi, then b.msi. The /norestart switch keeps msiexec from
                // restarting the PC during the run.
                Array.Sort(packages);
                foreach (string package in packages)
                {
                    OSManager.CommandExecute(string.Format("msiexec /i \"{0}\" /quiet /norestart", package));
                }
            }

            StateBase.WriteStatus(setting, PROCSTATE.UPDATE_FPGA);
            return StateBase.CreateInstance(PROCSTATE.UPDATE_FPGA);
        }

        public override int ProgressPercentage { get { return 70; } }
        public override string ProgressText { get { return "silent install"; } }
    }
}
