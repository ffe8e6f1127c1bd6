Imports System.Text

''' <summary>
''' Runs RemoteVerup's Main as a user starts it, with the package beside the exe, against the
''' controller's stand-ins.
''' </summary>
Public Class RemoteRunTests
    Implements IDisposable

    ''' <summary>
    ''' Package folder for the given name; MakePackage fills it and Dispose deletes it after each
    ''' test, so no test sees the package of another.
    ''' </summary>
    Private ReadOnly m_package As String = CommonPath.GetTargetInstallerLocation("FH-XXX-H")

    Private Sub MakePackage()
        Directory.CreateDirectory(Path.Combine(m_package, "sub"))
        ' Version.ini is written as UTF-16 with CRLF lines, and the asterisks make the camera
        ' driver and FPGA entries patterns; in the refusal theory below, a local driver 3.00 and
        ' an FPGA 1.30 fall outside them.
        File.WriteAllText(Path.Combine(m_package, "Version.ini"), String.Join(vbCrLf, _
            "[Version]", "Machine=FH", "Version=Ver.6.50", "Date=2026/12/10", "CameraDriver=2.1*", "CameraFPGA=1.2*"), Encoding.Unicode)
        File.WriteAllText(Path.Combine(m_package, "VerupDeployer.exe"), "deployer")
        File.WriteAllText(Path.Combine(m_package, "sub", "readme.txt"), "readme")
    End Sub

    ''' <summary>
    ''' Finds Program.Main by name in the assembly that holds FZ_VBSupport and invokes it with the
    ''' controller folder wrapped in double quotes, as on a command line. The result is whatever
    ''' Main left in Environment.ExitCode, which Dispose resets to 0 so it does not carry over to
    ''' the next test.
    ''' </summary>
    Private Shared Function RunRemoteVerup(ByVal ctl As Controller) As Integer
        Dim main = GetType(FZ_VBSupport).Assembly.GetType("RemoteVerup.Program").GetMethod("Main")
        main.Invoke(Nothing, New Object() {New String() {"""" & ctl.Folder & """"}})
        Return Environment.ExitCode
    End Function

    <Fact>
    Public Sub UpdateUploadsThePackageAndStartsTheVersionUp()
        Dim ctl As New Controller()
        MakePackage()
        ' Two OKs: the first answers the dialog that shows the package version, the second the end
        ' message.
        Using op As New DialogOperator("OK", "OK")
            Assert.Equal(0, RunRemoteVerup(ctl))
            Assert.Contains("FH Ver.6.50 2026/12/10", op.Messages(0))
            Assert.Equal(MessageManager.GetText("Message", "MessageRemoteEnd"), op.Messages(1))
        End Using
        Dim ramDisk = Path.Combine(ctl.DataDir, "RAMDisk")
        Assert.Equal("deployer", File.ReadAllText(Path.Combine(ramDisk, "VerupDeployer.exe")))
        Assert.Equal("readme", File.ReadAllText(Path.Combine(ramDisk, "sub", "readme.txt")))
        ' Compared byte for byte, so the UTF-16 file, byte order mark included, must arrive
        ' unchanged.
        Assert.True(File.ReadAllBytes(Path.Combine(m_package, "Version.ini")).SequenceEqual(File.ReadAllBytes(Path.Combine(ramDisk, "Version.ini"))))
        Dim macro = ctl.MacroLines()
        ' The first macro line must start the uploaded deployer from the RAM disk with an empty
        ' quoted argument; the second must refer to the startup shortcut.
        Assert.Equal("Shell ""C:\Data\RAMDisk\VerupDeployer.exe  ""+Chr$(34)+""""+Chr$(34), True", macro(0))
        Assert.Contains("Tool\FZ-CoreRA.exe", macro(1))
        Assert.Contains("verup\startup.lnk", macro(1))
    End Sub

    ''' <summary>
    ''' An Error.log already in the RAM disk folder, even an empty one, makes the run exit with -1
    ''' and show its text as the second message; exactly one macro line is left.
    ''' </summary>
    <Theory>
    <InlineData("Deploy failed.")>
    <InlineData("")>
    Public Sub ErrorLogOfTheDeployerIsShownAsTheError(ByVal errorText As String)
        Dim ctl As New Controller()
        MakePackage()
        Directory.CreateDirectory(Path.Combine(ctl.DataDir, "RAMDisk"))
        File.WriteAllText(Path.Combine(ctl.DataDir, "RAMDisk", "Error.log"), errorText)
        ' No buttons are given, so every dialog is answered with OK.
        Using op As New DialogOperator()
            Assert.Equal(-1, RunRemoteVerup(ctl))
            Assert.Equal(errorText, op.Messages(1))
        End Using
        Assert.Single(ctl.MacroLines())
    End Sub

    ''' <summary>
    ''' Each row gives a setting, whether a package exists, the buttons to press in order, and the
    ''' message key that the last dialog must end with; every row must exit with -1 and leave
    ''' neither a RAM disk folder nor a macro log.
    ''' </summary>
    <Theory>
    <InlineData("", False, "", "ErrorPackageNotExist")>
    <InlineData("LocalVersion=Ver.6.29", True, "", "ErrorNotSupportVer")>
    <InlineData("LocalCameraDriverVersion=3.00", True, "", "ErrorNeedDriverUpdate")>
    <InlineData("", True, "Cancel", "MessageVerupStart1")>
    <InlineData("LocalCameraFPGAVersion=1.30", True, "OK,Cancel", "WarnningNeedFPGAUpdate")>
    Public Sub RefusedOrCancelledUpdateUploadsNothing(ByVal setting As String, ByVal withPackage As Boolean, _
                                                      ByVal buttons As String, ByVal lastMessage As String)
        Dim ctl As New Controller(setting)
        If withPackage Then MakePackage()
        ' RemoveEmptyEntries turns an empty string into no buttons at all, so those rows answer OK
        ' throughout.
        Using op As New DialogOperator(buttons.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
            Assert.Equal(-1, RunRemoteVerup(ctl))
            Assert.EndsWith(MessageManager.GetText("Message", lastMessage), op.Messages.Last())
        End Using
        Assert.False(Directory.Exists(Path.Combine(ctl.DataDir, "RAMDisk")))
        Assert.Empty(ctl.MacroLines())
    End Sub

    ''' <summary>
    ''' Calls FTPControl directly against the address from FTP_SETTINGS; the server's data folder is
    ''' DataDir, which Controller empties first, so any file found there comes from this test.
    ''' </summary>
    <Fact>
    Public Sub FtpTransfersReachTheController()
        Dim ctl As New Controller()
        Dim url = "ftp://" & ctl.Address
        Dim local = Path.Combine(ctl.Folder, "a.txt")
        File.WriteAllText(local, "alpha")
        Assert.True(FTPControl.UploadFile(local, url & "/a.txt"))
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(ctl.DataDir, "a.txt")))
        Assert.True(FTPControl.IsExistFile(url & "/a.txt", "anonymous", ""))
        Assert.False(FTPControl.IsExistFile(url & "/none.txt", "anonymous", ""))
        Assert.True(FTPControl.DownloadFile(url & "/a.txt", Path.Combine(ctl.Folder, "copy.txt")))
        Assert.Equal("alpha", File.ReadAllText(Path.Combine(ctl.Folder, "copy.txt")))

        Directory.CreateDirectory(Path.Combine(ctl.DataDir, "box"))
        File.WriteAllText(Path.Combine(ctl.DataDir, "box", "b.txt"), "beta")
        File.WriteAllText(Path.Combine(ctl.DataDir, "box", "c.txt"), "gamma")
        Dim dest = Path.Combine(ctl.Folder, "box")
        Assert.True(FTPControl.DownloadFolder(url & "/box", "anonymous", "", dest, True))
        Assert.Equal("beta", File.ReadAllText(Path.Combine(dest, "b.txt")))
        Assert.Equal("gamma", File.ReadAllText(Path.Combine(dest, "c.txt")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.ExitCode = 0
        If Directory.Exists(m_package) Then Directory.Delete(m_package, True)
    End Sub

End Class
