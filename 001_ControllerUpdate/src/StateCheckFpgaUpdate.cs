using System.Windows.Forms;

namespace ControllerUpdate
{
    /// <summary>
    /// Reports whether any firmware image still needs updating after the update step has run.
    /// </summary>
    class StateCheckFpgaUpdate : StateBase
    {
        public override StateBase execute(IniFile setting)
        {
            StateBase state = null;

            // All four checks always run, because |= does not short-circuit; any one of them still
            // true counts as a failed install.
            bool result = false;
            result |= FpgaManager.CheckDioFpgaUpdate();
            result |= FpgaManager.CheckCamFpgaUpdate();
            result |= FpgaManager.CheckFhvFpgaUpdate();
            result |= FpgaManager.CheckFhvSduUpdate();
            if (result)
            {
                MessageBox.Show(MessageManager.GetText("MainForm", "FpgaInstallFail"), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // The run moves on to the next step even after a failure, so the error is shown but
            // does not stop it.
            StateBase.WriteStatus(setting, PROCSTATE.UPDATE_FHLITE);
            state = StateBase.CreateInstance(PROCSTATE.UPDATE_FHLITE);

            return state;
        }

        public override int ProgressPercentage { get { return 85; } }
        public override string ProgressText { get { return "check fpga update"; } }
    }
}
