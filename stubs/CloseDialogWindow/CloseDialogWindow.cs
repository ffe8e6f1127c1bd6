// Stand-in for the controller's CloseDialogWindow.exe (a helper program of the controller that is
// not here). ControllerUpdate starts it on FH, FHL, FH2 and FHV7 and kills it at the end: it waits
// until it is killed.
using System.Threading;

static class CloseDialogWindow
{
    static void Main()
    {
        Thread.Sleep(Timeout.Infinite);
    }
}
