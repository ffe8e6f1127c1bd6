namespace ControllerUpdate
{
    public static class RestartPC
    {
        /// <summary>
        /// The run ends with the RESTART exit code; the saved step carries it on after the restart.
        /// </summary>
        public static void Restart()
        {
            OSManager.CommandExecute("shutdown /r /t 0");
            Common.ApplicationResult = APPRESULT.RESTART;
        }
    }
}
