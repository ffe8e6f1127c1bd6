''' <summary>
''' Checks two UI pieces under a real message loop: a check dialog that a DialogOperator answers by
''' ticking its box and pressing Cancel, and a ProgressForm whose job throws, where a ten-second
''' timer closes the form so a hung test still ends.
''' </summary>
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
        ' True only because the operator ticks every visible check box before it presses a button.
        Assert.True(check)
    End Sub

    <Fact>
    Public Sub JobThatThrowsReachesTheCallerAndClosesTheForm()
        Dim worker As New ComponentModel.BackgroundWorker
        AddHandler worker.DoWork, Sub(sender, e) Throw New IOException("Disk full.")
        Dim failure As Exception = Nothing
        Using form As New ProgressForm(worker, Nothing), timeout As New Timer With {.Interval = 10000}
            AddHandler form.WorkCompleted, Sub(sender, e) failure = e.Error
            AddHandler timeout.Tick, Sub(sender, e) form.Close()
            timeout.Start()
            Application.Run(form)
            Assert.Null(form.WokerResult)
        End Using
        Assert.Equal("Disk full.", failure?.Message)
    End Sub

End Class
