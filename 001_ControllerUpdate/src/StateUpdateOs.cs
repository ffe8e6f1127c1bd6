/*
 * Applies OSManager's OS settings, which the tests see as reg add commands, then saves and returns
 * RESTORE_FBWF_STATE so the write filter comes back on next.
 */
namespace ControllerUpdate
{
    class StateUpdateOs : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            OSManager.UpdateOsSettings(setting);

            StateBase.WriteStatus(setting, PROCSTATE.RESTORE_FBWF_STATE);
            return StateBase.CreateInstance(PROCSTATE.RESTORE_FBWF_STATE);
        }

        public override int ProgressPercentage { get { return 50; } }
        public override string ProgressText { get { return "update os setting"; } }
    }
}
