' Entry point of a tool that pushes a version-update package to a remote controller and starts it.
' Main binds the native support DLL from the folder given as the first argument, loads the UI
' language, then runs ProgressForm with a BackgroundWorker, the controller address and two
' handlers. WorkValidating checks the package and versions, asks the user, and can cancel through
' its CancelEventArgs. DoWork uploads the package over FTP, runs the deployer remotely, checks for
' its error log and launches the update. WorkCompleted shows the outcome, and Main maps the
' WorkerRet result to exit code 0 or -1.
Imports System.ComponentModel
Imports System.IO

Module Program

    ''' <summary>
    ''' Carries DoWork's outcome through e.Result to the completion handler and to Main. ErrorString
    ''' is the text shown on failure.
    ''' </summary>
    Private Class WorkerRet
        Public Result As Boolean
        Public ErrorString As String

        Public Sub New(ByVal ret As Boolean, ByVal errorTxt As String)
            Result = ret
            ErrorString = errorTxt
        End Sub
    End Class

    ''' <summary>
    ''' アプリケーションのメイン エントリ ポイントです。
    ''' </summary>
    <STAThread()> _
    Sub Main(ByVal args() As String)

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' args(0) must be present. Surrounding double quotes are stripped, so a quoted folder path
        ' still combines correctly.
        Dim fzPath = args(0).Trim(""""c)

        Dim fzSupportDll As String = Path.Combine(fzPath, "FZ-VBSupport.dll")

        ' Must come before any other FZ_VBSupport call, including the language lookup below,
        ' because every wrapper calls a delegate that is set here.
        FZ_VBSupport.Binding(fzSupportDll)


        Dim lang As String = FZ_VBSupport.GetLanguage
        ' The language is loaded before any dialog is created, so captions and messages appear
        ' translated.
        MessageManager.SetLanguage(lang)


        Dim remoteCtlIp As String = FZ_VBSupport.GetControllerIPAddress()
        Dim workRet = New WorkerRet(False, "")

        Dim bw As New BackgroundWorker
        AddHandler bw.DoWork, AddressOf DoWork

        Using frm As New ProgressForm(bw, remoteCtlIp)

            AddHandler frm.WorkValidating, AddressOf WorkValidating
            AddHandler frm.WorkCompleted, AddressOf WorkCompleted

            Application.Run(frm)

            ' A cancelled run, or a job that threw, keeps the initial False result and exits with -1.
            If (frm.Cancel = False) AndAlso (frm.WokerResult IsNot Nothing) Then
                workRet = DirectCast(frm.WokerResult, WorkerRet)
            End If
        End Using

        ' Exit code 0 only when the job ran and reported success; a cancel, an exception or a
        ' failure all give -1.
        If workRet.Result Then
            System.Environment.ExitCode = 0
        Else
            System.Environment.ExitCode = -1
        End If

    End Sub

    Private Sub DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ' e.Result is set to this object at the start, and later steps change the same object.
        ' Every Exit Sub path therefore still reports the failure recorded just before it.
        Dim workRet = New WorkerRet(True, "")
        e.Result = workRet

        Dim remoteIp As String = CStr(e.Argument)


        Dim ret As Boolean
        Dim errFile As String


        '
        'リモート制御をかける
        '
        Dim exePath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        ' The package folder for this software type, beside the executable, is mirrored to the
        ' RAMDisk folder on the controller's FTP server with anonymous login. UploadFolder first
        ' removes and recreates the remote folder.
        Dim ftpDest As String = "ftp://" & remoteIp & "/RAMDisk"
        Dim softwareType As String = FZ_VBSupport.GetSoftwareType()
        ret = RemoteVerup.FTPControl.UploadFolder(ftpDest, "anonymous", "", Path.Combine(exePath, softwareType), True)
        If (ret = False) Then
            workRet.Result = False
            workRet.ErrorString = MessageManager.GetText("Message", "ErrorFTP")
            Exit Sub
        End If

        '
        ''バッチ実行、アップデート用実行ファイル実行.
        ret = FZ_VBSupport.RemoteExecute("C:\Data\RAMDisk\VerupDeployer.exe", "", True)
        ' The deployer runs with wait True, so the error-log check below comes after its run. A
        ' failure to submit the macro is reported with the same FTP error text.
        If (ret = False) Then
            workRet.Result = False
            workRet.ErrorString = MessageManager.GetText("Message", "ErrorFTP")
            Exit Sub
        End If

        '
        ''エラーファイルが無いかチェック.
        errFile = "C:\Data\RAMDisk\Error.log"

        ' An Error.log on the controller marks the deployment as failed. It is copied to a temp
        ' file that Path.GetTempFileName has just created, read, deleted locally, and its text
        ' becomes the error shown to the user.
        If (FZ_VBSupport.IsExistFile(errFile) = True) Then
            Dim tempFile As String
            tempFile = Path.GetTempFileName()

            FZ_VBSupport.GetFile(errFile, tempFile)

            Dim errTxt As String = File.ReadAllText(tempFile)
            File.Delete(tempFile)
            workRet.Result = False
            workRet.ErrorString = errTxt
        Else
            ' The update tool is launched only when no error log exists.
            ret = RemoteVerup.FZ_VBSupport.RemoteExecuteVerup()

            If (ret = False) Then
                workRet.Result = False
                workRet.ErrorString = "VerupXP launch error."
            End If
        End If

        e.Result = workRet
    End Sub

    Private Sub WorkValidating(ByVal sender As Object, ByVal e As CancelEventArgs)
        ' Checks run in a fixed order, and the first failure shows an error and sets e.Cancel: the
        ' package folder must exist, the controller version must be supported, and no driver
        ' update may be needed. The user then confirms the target version; a needed FPGA update
        ' only warns and lets the user continue with OK.
        Dim baseform = DirectCast(sender, Form)

        Dim remoteCtlIp As String = FZ_VBSupport.GetControllerIPAddress
        Dim softwareType As String = FZ_VBSupport.GetSoftwareType()
        Dim pkg As New Package(softwareType)
        Dim appVer = remoteCtlIp & " : " & FZ_VBSupport.GetApplicationFullVersion()


        If pkg.IsExist = False Then
            MessageDialog.ShowMessageDialog(baseform, MessageManager.GetText("Message", "ErrorPackageNotExist"), _
                      appVer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            Exit Sub
        End If

        If FZ_VBSupport.IsSupportedVersion() = False Then
            MessageDialog.ShowMessageDialog(baseform, MessageManager.GetText("Message", "ErrorNotSupportVer"), _
                      appVer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            Exit Sub
        End If

        If (pkg.IsNeedDriverUpdate() = True) Then
            MessageDialog.ShowMessageDialog(baseform, MessageManager.GetText("Message", "ErrorNeedDriverUpdate"), _
                      appVer, MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
            Exit Sub
        End If

        Dim msg As String = MessageManager.GetText("Message", "MessageVerupStart0") + vbCrLf + _
                            pkg.ApplicationVersion + vbCrLf + vbCrLf + _
                            MessageManager.GetText("Message", "MessageVerupStart1")
        Dim dr = MessageDialog.ShowMessageDialog(baseform, msg, _
                                       appVer, MessageBoxButtons.OKCancel, MessageBoxIcon.Information)

        If (dr <> DialogResult.OK) Then
            e.Cancel = True
            Exit Sub
        End If

        If pkg.IsNeedFPGAUpdate Then
            dr = MessageDialog.ShowMessageDialog(baseform, MessageManager.GetText("Message", "WarnningNeedFPGAUpdate"), _
                                       appVer, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

            If (dr <> DialogResult.OK) Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    Private Sub WorkCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Dim baseform = DirectCast(sender, Form)
        ' A job that threw has no result; its exception's message is shown as the error.
        Dim workRet = If(e.Error Is Nothing, DirectCast(e.Result, WorkerRet), New WorkerRet(False, e.Error.Message))

        ' A False result shows its ErrorString, even an empty one, instead of the completion message.
        If (workRet IsNot Nothing) AndAlso (workRet.Result = False) Then
            MessageDialog.ShowMessageDialog(baseform, workRet.ErrorString, "ERROR", _
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' On success the address and version are queried again, so the title shows the values
            ' the controller reports at completion.
            Dim remoteCtlIp As String = FZ_VBSupport.GetControllerIPAddress
            Dim appVer = remoteCtlIp & " : " & FZ_VBSupport.GetApplicationFullVersion()

            MessageDialog.ShowMessageDialog(baseform, MessageManager.GetText("Message", "MessageRemoteEnd"), _
                        appVer, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

End Module
