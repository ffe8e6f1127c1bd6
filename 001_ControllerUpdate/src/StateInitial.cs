/*
 * The first step empties the recycle bin and saves CHECK_DRIVER_STATE before returning it, so a
 * run that stops afterwards resumes at the driver check.
 */
namespace ControllerUpdate
{
    class StateInitial : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            OSManager.EmptyRecycleBin();

            StateBase.WriteStatus(setting, PROCSTATE.CHECK_DRIVER_STATE);
            return StateBase.CreateInstance(PROCSTATE.CHECK_DRIVER_STATE);
        }

        public override int ProgressPercentage { get { return 0; } }
        public override string ProgressText { get { return "initialize"; } }
    }
}
