/*
 * Installs the Camera, EcatDio and PROFINET drivers whose bundled .sys differs from the installed
 * one, then saves and returns UPDATE_TMDRIVER, the TPM driver step.
 */
namespace ControllerUpdate
{
    class StateUpdateDrivers : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            DriverManager.UpdateDrivers();

            StateBase.WriteStatus(setting, PROCSTATE.UPDATE_TMDRIVER);
            return StateBase.CreateInstance(PROCSTATE.UPDATE_TMDRIVER);
        }

        public override int ProgressPercentage { get { return 30; } }
        public override string ProgressText { get { return "update drivers"; } }
    }
}
