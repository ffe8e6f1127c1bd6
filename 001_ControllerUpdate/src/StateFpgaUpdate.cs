/*
 * Writes the out-of-date FPGA images, then saves and returns CHECK_UPDATEFPGA, so the next step or
 * the next run checks those writes.
 */
namespace ControllerUpdate
{
    class StateFpgaUpdate : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            FpgaManager.UpdateFpga();

            StateBase.WriteStatus(setting, PROCSTATE.CHECK_UPDATEFPGA);
            return StateBase.CreateInstance(PROCSTATE.CHECK_UPDATEFPGA);
        }

        public override int ProgressPercentage { get { return 80; } }
        public override string ProgressText { get { return "update fpga"; } }
    }
}
