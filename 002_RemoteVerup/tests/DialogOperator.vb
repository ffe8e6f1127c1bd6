Imports System.Threading

''' <summary>
''' Answers each MessageDialog that opens as the operator would: ticks a check box that it shows,
''' then presses the next button of the list (OK once the list is used up). The dialogs' messages
''' are kept in order.
''' </summary>
Friend Class DialogOperator
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_buttons As Queue(Of String)
    Private ReadOnly m_watcher As Thread
    Private m_stop As Boolean

    Public Sub New(ParamArray buttons() As String)
        m_buttons = New Queue(Of String)(buttons)
        m_watcher = New Thread(AddressOf Watch) With {.IsBackground = True}
        m_watcher.Start()
    End Sub

    Private Sub Watch()
        Dim answered As New HashSet(Of Form)
        While Not m_stop
            For Each dialog In Application.OpenForms.OfType(Of MessageDialog)().ToArray()
                If dialog.IsHandleCreated AndAlso dialog.Visible AndAlso answered.Add(dialog) Then
                    dialog.BeginInvoke(New Action(Of Form)(AddressOf Answer), dialog)
                End If
            Next
            Thread.Sleep(100)
        End While
    End Sub

    Private Sub Answer(ByVal dialog As Form)
        Dim controls = AllControls(dialog)
        Messages.Add(controls.OfType(Of Label)().First().Text)
        For Each box In controls.OfType(Of CheckBox)().Where(Function(c) c.Visible)
            box.Checked = True
        Next
        Dim caption = If(m_buttons.Count > 0, m_buttons.Dequeue(), "OK")
        controls.OfType(Of Button)().First(Function(b) b.Visible AndAlso b.Text = caption).PerformClick()
    End Sub

    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each child As Control In parent.Controls
            list.Add(child)
            list.AddRange(AllControls(child))
        Next
        Return list
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_stop = True
        m_watcher.Join()
    End Sub
End Class
