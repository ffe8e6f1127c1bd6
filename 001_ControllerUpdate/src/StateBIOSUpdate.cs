namespace ControllerUpdate
{
    class StateBIOSUpdate : StateBase
    {

        /// <summary>
        /// The step is saved before the restart, so after a BIOS update the next start resumes at
        /// RESTART_VERUP.
        /// </summary>
        public override StateBase execute(IniFile setting)
        {
            bool isUpdated = false;
            if (BiosManager.CheckBios())
            {
                BiosManager.UpdateBios();
                isUpdated = true;
            }

            StateBase.WriteStatus(setting, PROCSTATE.RESTART_VERUP);
            StateBase state = StateBase.CreateInstance(PROCSTATE.RESTART_VERUP);
            if (isUpdated)
            {
                // Returning null ends the loop here; the saved status carries the run on after the
                // reboot.
                RestartPC.Restart();
                return null;
            }
            return state;
        }

        public override int ProgressPercentage { get { return 95; } }
        public override string ProgressText { get { return "update bios"; } }
    }
}
