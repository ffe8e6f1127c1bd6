namespace ControllerUpdate
{
    class StateUpdateFbwf : StateBase
    {
        /// <summary>
        /// The filter is turned off and the PC restarted, so the drivers are written to the disk itself;
        /// the run goes on at UPDATE_DRIVERS after the restart.
        /// </summary>
        public override StateBase execute(IniFile setting)
        {
            OSManager.CommandExecute("fbwfmgr /disable");

            StateBase.WriteStatus(setting, PROCSTATE.UPDATE_DRIVERS);
            RestartPC.Restart();
            return null;
        }

        public override int ProgressPercentage { get { return 20; } }
        public override string ProgressText { get { return "disable fbwf"; } }
    }
}
