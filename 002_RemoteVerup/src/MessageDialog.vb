''' <summary>
''' Stands in for MessageBox.Show, using its own icons.
''' </summary>
Public Class MessageDialog

    Shared Function ShowMessageDialog(ByVal owner As IWin32Window, _
    ByVal message As String, ByVal title As String, _
    ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult

        Dim Result As DialogResult

        Dim dlg As New DialogWindow()
        dlg.SetMessage(message)
        dlg.Text = title

        dlg.SetButtons(buttons)

        ' Icons other than these four leave IconImage unset.
        Select Case icon
            Case MessageBoxIcon.Information
                dlg.IconImage = My.Resources.info
            Case MessageBoxIcon.Question
                dlg.IconImage = My.Resources.question_005
            Case MessageBoxIcon.Error
                dlg.IconImage = My.Resources._error
            Case MessageBoxIcon.Warning
                dlg.IconImage = My.Resources.Warning
        End Select

        Result = dlg.ShowDialog(owner)

        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' after the result is read.
        dlg.Dispose()

        Return Result
    End Function

End Class
