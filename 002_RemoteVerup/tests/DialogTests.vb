Public Class DialogTests

    <Fact>
    Public Sub CheckDialogReturnsThePressedButtonAndTheCheckBox()
        MessageManager.SetLanguage("eng")
        Dim check As Boolean = False
        Dim result As DialogResult
        Using op As New DialogOperator("Cancel")
            result = MessageDialog.ShowMessageDialogCheck(Nothing, "Overwrite?", "Title", _
                        MessageBoxButtons.OKCancel, MessageBoxIcon.Question, check)
            Assert.Equal({"Overwrite?"}, op.Messages)
        End Using
        Assert.Equal(DialogResult.Cancel, result)
        Assert.True(check)
    End Sub

End Class
