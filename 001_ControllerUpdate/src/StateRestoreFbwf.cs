/*
 * Turns the write filter back on with fbwfmgr, the filter StateUpdateFbwf turned off before its
 * restart, then saves and returns SILENT_INSTALL as the next step.
 */
namespace ControllerUpdate
{
    class StateRestoreFbwf : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            OSManager.CommandExecute("fbwfmgr /enable");

            StateBase.WriteStatus(setting, PROCSTATE.SILENT_INSTALL);
            return StateBase.CreateInstance(PROCSTATE.SILENT_INSTALL);
        }

        public override int ProgressPercentage { get { return 60; } }
        public override string ProgressText { get { return "restore fbwf"; } }
    }
}
