''' <summary>
''' What a job reports with BackgroundWorker.ReportProgress: the title and text of the step in
''' progress, shown in the ProgressForm's caption.
''' </summary>
Public Class ProgressState

    Private m_title As String
    Private m_text As String

    Public Sub New(ByVal title As String, ByVal text As String)
        m_title = title
        m_text = text
    End Sub

    Public ReadOnly Property Title() As String
        Get
            Return m_title
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return m_text
        End Get
    End Property
End Class
