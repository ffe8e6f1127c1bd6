namespace ControllerUpdate
{
    class StateCheckDriver : StateBase
    {

        /// <summary>
        /// Decides whether the filter-off and update path is needed, or the run can go straight to
        /// restoring the filter.
        /// </summary>
        public override StateBase execute(IniFile setting)
        {
            StateBase state = null;

            bool isUpdateDrivers = DriverManager.CheckDriverUpdate();
            // A TPM driver check result other than success counts as needing an update.
            if (DriverManager.CheckTPMDriver() != (int)OSManager.ERROR_SUCCESS)
            {
                isUpdateDrivers = true;
            }
            if (DriverManager.CheckPROFINETDriver())
            {
                isUpdateDrivers = true;
            }
            // Setting TM_ReInstall in the settings file forces the update path even when every
            // driver is current.
            isUpdateDrivers |= setting.ReadBool("Setting", "TM_ReInstall", false);
            
            isUpdateDrivers |= OSManager.CheckOsUpdate(setting);

            if (isUpdateDrivers)
            {
                StateBase.WriteStatus(setting, PROCSTATE.UPDATE_FBWF_STATE);
                state = StateBase.CreateInstance(PROCSTATE.UPDATE_FBWF_STATE);
            }
            else
            {
                StateBase.WriteStatus(setting, PROCSTATE.RESTORE_FBWF_STATE);
                state = StateBase.CreateInstance(PROCSTATE.RESTORE_FBWF_STATE);
            }

            return state;
        }

        public override int ProgressPercentage { get { return 15; } }
        public override string ProgressText { get { return "check driver state"; } }
    }
}
