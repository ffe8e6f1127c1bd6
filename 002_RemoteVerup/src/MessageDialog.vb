''' <summary>
''' Replaces MessageBox with a form whose button captions come from MessageManager, so dialogs
''' follow the loaded language. Each shared Show method builds the form through the private
''' constructor, shows it modally and disposes it. The constructor maps a MessageBoxButtons value
''' onto four fixed buttons, picks an icon resource and sizes the client area from the layouts'
''' preferred sizes. Each button handler sets DialogResult and closes the form, and that value is
''' what ShowDialog returns. The optional check box is exposed through Checked, which
''' ShowMessageDialogCheck seeds before showing and reads back after the dialog closes.
''' </summary>
Public Class MessageDialog

    Public Shared Function ShowMessageDialog(ByVal owner As IWin32Window, _
                                            ByVal message As String, _
                                            ByVal title As String, _
                                            ByVal buttons As MessageBoxButtons, _
                                            ByVal icon As MessageBoxIcon _
                                            ) As DialogResult

        Dim result As DialogResult = DialogResult.None
        Using dialog As New MessageDialog(message, title, buttons, icon)
            result = dialog.ShowDialog(owner)
        End Using
        Return result

    End Function

    Public Shared Function ShowMessageDialogCheck(ByVal owner As IWin32Window, _
                                                  ByVal message As String, _
                                                  ByVal title As String, _
                                                  ByVal buttons As MessageBoxButtons, _
                                                  ByVal icon As MessageBoxIcon, _
                                                  ByRef [check] As Boolean _
                                                  ) As DialogResult

        Dim result As DialogResult = DialogResult.None
        Using dialog As New MessageDialog(message, _
                                          title, _
                                          buttons, _
                                          icon, _
                                          True)
            ' check is ByRef. Its value seeds the box before the form is shown, and the user's
            ' final choice is written back while the form is still alive inside Using.
            dialog.Checked = [check]
            result = dialog.ShowDialog(owner)
            [check] = dialog.Checked
        End Using
        Return result

    End Function


    Private Sub New(ByVal message As String, _
                    ByVal title As String, _
                    ByVal buttons As MessageBoxButtons, _
                    ByVal icon As MessageBoxIcon, _
                    Optional ByVal useCheck As Boolean = False)

        InitializeComponent()

        ' Captions are looked up at construction. If SetLanguage has loaded no text for a key,
        ' GetText returns the key itself, so the OK button would read "Dialog/MenuOK".
        btnOk.Text = MessageManager.GetText("Dialog", "MenuOK")
        btnCancel.Text = MessageManager.GetText("Dialog", "MenuCancel")
        btnYes.Text = MessageManager.GetText("Dialog", "MenuYes")
        btnNo.Text = MessageManager.GetText("Dialog", "MenuNo")

        Me.Text = title
        lblMessage.Text = message
        ' The panel is both hidden and disabled when unused, because the width calculation below
        ' tests Enabled rather than Visible.
        pnlCheckBoxArea.Visible = useCheck
        pnlCheckBoxArea.Enabled = useCheck

        Select Case buttons
            Case MessageBoxButtons.OK
                btnOk.Visible = True
                btnCancel.Visible = False
                btnYes.Visible = False
                btnNo.Visible = False

            ' RetryCancel and AbortRetryIgnore have no buttons of their own: they reuse OK/Cancel
            ' and Yes/No/Cancel. Callers therefore receive OK, Yes, No or Cancel, never Retry,
            ' Abort or Ignore.
            Case MessageBoxButtons.OKCancel, _
                 MessageBoxButtons.RetryCancel
                btnOk.Visible = True
                btnCancel.Visible = True
                btnYes.Visible = False
                btnNo.Visible = False

            Case MessageBoxButtons.YesNo
                btnOk.Visible = False
                btnCancel.Visible = False
                btnYes.Visible = True
                btnNo.Visible = True

            Case MessageBoxButtons.AbortRetryIgnore, _
                 MessageBoxButtons.YesNoCancel
                btnOk.Visible = False
                btnCancel.Visible = True
                btnYes.Visible = True
                btnNo.Visible = True
        End Select

        ' Aliases such as Hand, Stop, Exclamation and Asterisk share their values with Error,
        ' Warning and Information, so they land in the same cases.
        Select Case icon
            Case MessageBoxIcon.Error
                picIcon.Image = My.Resources._error
            Case MessageBoxIcon.Information
                picIcon.Image = My.Resources.info
            Case MessageBoxIcon.Warning
                picIcon.Image = My.Resources.Warning
            Case MessageBoxIcon.Question
                picIcon.Image = My.Resources.question_005
            Case MessageBoxIcon.None
                pnlIcon.Visible = False
                pnlIcon.Enabled = False
        End Select

        ' Height is the button strip plus the message layout's preferred height. Width is the
        ' larger of the message width and the button row width plus either the check-box panel
        ' width or 8 when the panel is unused. Example: a message 300 wide, a check box 120 and
        ' buttons 200 give Max(300, 320) = 320.
        Dim height As Integer = Me.pnlButtonArea.Height + layoutMessage.PreferredSize.Height
        Dim width1 As Integer = layoutMessage.PreferredSize.Width
        ' IIf evaluates both branches and returns Object, hence the CInt; reading Width in the
        ' unused branch has no effect.
        Dim width2 As Integer = CInt(IIf(Me.pnlCheckBoxArea.Enabled, Me.pnlCheckBoxArea.Width, 8)) _
                              + layoutButton.PreferredSize.Width
        Dim width As Integer = Math.Max(width1, width2)
        Me.ClientSize = New Size(width, height)

    End Sub

    ''' <summary>
    ''' Wraps the inner check box, so the shared method can set and read it around ShowDialog.
    ''' </summary>
    Public Property [Checked]() As Boolean
        Get
            Return Me.chkAllWrite.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.chkAllWrite.Checked = value
        End Set
    End Property


    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Each handler fixes the value ShowDialog returns. On a modal form, setting DialogResult
        ' already ends the dialog, and Close follows.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click
        Me.DialogResult = DialogResult.No
        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
