using System.IO;

namespace ControllerUpdate
{
    class StateRestartVerup : StateBase
    {
        /// <summary>
        /// The last step: the saved step goes back to INITIAL, so the next update starts afresh, and the
        /// version-up is started again.
        /// </summary>
        public override StateBase execute(IniFile setting)
        {
            StateBase.WriteStatus(setting, PROCSTATE.INITIAL);
            OSManager.CommandExecute(string.Format("start \"\" \"{0}\"", Path.Combine(Common.ApplicationDir, "startup.lnk")));
            return null;
        }

        public override int ProgressPercentage { get { return 100; } }
        public override string ProgressText { get { return "restart verup"; } }
    }
}
