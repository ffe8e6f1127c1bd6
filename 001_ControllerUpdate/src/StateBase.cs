namespace ControllerUpdate
{
    /// <summary>
    /// One step of the update run; each step does its work and returns the next step, or null to
    /// stop the loop in Main.
    /// </summary>
    public abstract class StateBase
    {
        public abstract StateBase execute(IniFile setting);
        public virtual int ProgressPercentage { get { return 0; } }
        public virtual string ProgressText { get { return ""; } }
        public virtual string ProgressTitle { get { return "Install"; } }

        /// <summary>
        /// The step to resume from is read from the settings file, so a run that was cut off by a
        /// restart continues where it left off. A missing key gives 0.
        /// </summary>
        public static PROCSTATE ReadStatus(IniFile setting)
        {
            return (PROCSTATE)setting.ReadInt("Status", "state", 0);
        }
        /// <summary>
        /// The file is flushed at once so the saved step survives a restart that follows straight
        /// after.
        /// </summary>
        public static void WriteStatus(IniFile setting, PROCSTATE state)
        {
            setting.WriteInt("Status", "state", (int)state);
            setting.Flush();
        }

        /// <summary>
        /// Returns null for any state not listed here, which ends the run; a new step must be added
        /// both to PROCSTATE and to this switch.
        /// </summary>
        public static StateBase CreateInstance(PROCSTATE state)
        {
            StateBase instance = null;
            switch (state)
            {
                case PROCSTATE.INITIAL:
                    instance = new StateInitial();
                    break;
                case PROCSTATE.CHECK_DRIVER_STATE:
                    instance = new StateCheckDriver();
                    break;
                case PROCSTATE.UPDATE_FBWF_STATE:
                    instance = new StateUpdateFbwf();
                    break;
                case PROCSTATE.UPDATE_DRIVERS:
                    instance = new StateUpdateDrivers();
                    break;
                case PROCSTATE.UPDATE_TMDRIVER:
                    instance = new StateUpdateTMDrivers();
                    break;
                case PROCSTATE.UPDATE_OSSETTING:
                    instance = new StateUpdateOs();
                    break;
                case PROCSTATE.RESTORE_FBWF_STATE:
                    instance = new StateRestoreFbwf();
                    break;
                case PROCSTATE.RESTART_VERUP:
                    instance = new StateRestartVerup();
                    break;
                case PROCSTATE.SILENT_INSTALL:
                    instance = new StateSilentInstall();
                    break;
                case PROCSTATE.UPDATE_FPGA:
                    instance = new StateFpgaUpdate();
                    break;
                case PROCSTATE.CHECK_UPDATEFPGA:
                    instance = new StateCheckFpgaUpdate();
                    break;
                case PROCSTATE.UPDATE_FHLITE:
                    instance = new StateUpdateLiteExe();
                    break;
                case PROCSTATE.UPDATE_BIOS:
                    instance = new StateBIOSUpdate();
                    break;
            }
            return instance;
        }
    }
}
