namespace ControllerUpdate
{
    class StateUpdateTMDrivers : StateBase
    {
        /// <summary>
        /// TM_ReInstall in the settings file installs the TPM driver again even when it is current.
        /// </summary>
        public override StateBase execute(IniFile setting)
        {
            if (DriverManager.CheckTPMDriver() != (int)OSManager.ERROR_SUCCESS || setting.ReadBool("Setting", "TM_ReInstall", false))
            {
                DriverManager.UpdateTPMDriver();
            }

            StateBase.WriteStatus(setting, PROCSTATE.UPDATE_OSSETTING);
            return StateBase.CreateInstance(PROCSTATE.UPDATE_OSSETTING);
        }

        public override int ProgressPercentage { get { return 40; } }
        public override string ProgressText { get { return "update tpm driver"; } }
    }
}
