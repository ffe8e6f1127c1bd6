/*
 * Updates the FH-Lite program when OSManager's check against the settings file says it is needed;
 * either way the step saves and returns UPDATE_BIOS.
 */
namespace ControllerUpdate
{
    class StateUpdateLiteExe : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            if (OSManager.CheckFhLiteUpdate(setting))
            {
                OSManager.UpdateFhLiteExe(setting);
            }

            StateBase.WriteStatus(setting, PROCSTATE.UPDATE_BIOS);
            return StateBase.CreateInstance(PROCSTATE.UPDATE_BIOS);
        }

        public override int ProgressPercentage { get { return 90; } }
        public override string ProgressText { get { return "update fh-lite"; } }
    }
}
