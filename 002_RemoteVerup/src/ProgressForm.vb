' Runs a caller-supplied BackgroundWorker behind a progress window. On the first idle tick after
' showing, WorkValidating lets the caller veto the job; a veto sets Cancel and closes the form
' without starting the worker. Otherwise the worker runs with the stored argument, progress
' reports update caption and bar, and completion stores the result, raises WorkCompleted and
' closes the form.
Imports System.ComponentModel

Public Class ProgressForm

    Public Event WorkValidating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Event WorkCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)

    Private WithEvents m_background As BackgroundWorker

    Private m_args As Object
    Private m_result As Object = Nothing
    Private m_progressStyle As ProgressBarStyle
    Private m_cancel As Boolean = False

    Public Sub New(ByVal worker As BackgroundWorker, ByVal args As Object)
        Me.InitializeComponent()

        Me.m_background = worker
        Me.m_args = args
        ' The designer's style is saved so Idle can restore it only when the work actually starts.
        Me.m_progressStyle = Me.ProgressBar1.Style
        Me.ProgressBar1.Style = ProgressBarStyle.Continuous

        If Me.m_background IsNot Nothing Then
            Me.m_background.WorkerReportsProgress = True
            ' Attached by hand rather than through Handles, so both Idle and completion can detach
            ' it from a worker the form does not own.
            AddHandler Me.m_background.RunWorkerCompleted, AddressOf m_background_RunWorkerCompleted
        End If
    End Sub

    Private Sub ProgressForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Waiting for Idle lets the form finish painting first; Idle removes itself, so validation
        ' and start happen once.
        AddHandler Application.Idle, AddressOf Idle
    End Sub

    Private Sub Idle(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf Idle

        'バックグラウンド処理の開始前に、キャンセル処理を行う
        Dim eventArgs As New CancelEventArgs(False)
        RaiseEvent WorkValidating(Me, eventArgs)
        If eventArgs.Cancel Then
            m_cancel = True
            RemoveHandler Me.m_background.RunWorkerCompleted, AddressOf m_background_RunWorkerCompleted
            'キャンセルしたため、バックグラウンド処理を
            'キックせずにフォームを閉じる
            Me.Close()
        Else
            Me.ProgressBar1.Style = Me.m_progressStyle
            'バックグラウンド処理の呼び出し
            Me.m_background.RunWorkerAsync(m_args)
        End If
    End Sub

    Private Sub m_background_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' Stored first so WorkCompleted handlers can already read WokerResult. A job that threw or
        ' was cancelled has none, and reading it would throw.
        If (e.Error Is Nothing) AndAlso (Not e.Cancelled) Then
            Me.m_result = e.Result
        End If

        'バックグラウンドの処理完了
        RaiseEvent WorkCompleted(Me, e)

        RemoveHandler Me.m_background.RunWorkerCompleted, AddressOf m_background_RunWorkerCompleted
        Me.Close()
    End Sub

    ''' <summary>
    ''' A job that reports its steps gets a bar that follows them; one that reports nothing keeps the
    ''' marquee.
    ''' </summary>
    Private Sub m_background_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles m_background.ProgressChanged
        ' UserState must be a ProgressState; another type fails the cast, and Nothing makes the
        ' next line throw.
        Dim state = DirectCast(e.UserState, ProgressState)
        Me.Text = state.Title & " : " & state.Text
        Me.ProgressBar1.Style = ProgressBarStyle.Continuous
        ' ProgressPercentage must lie within the bar's Minimum and Maximum, or setting Value
        ' throws.
        Me.ProgressBar1.Value = e.ProgressPercentage
    End Sub

    Public ReadOnly Property WokerResult() As Object
        Get
            Return Me.m_result
        End Get
    End Property

    ''' <summary>
    ''' True only after a WorkValidating veto, not when the worker itself was cancelled.
    ''' </summary>
    Public ReadOnly Property Cancel() As Boolean
        Get
            Return Me.m_cancel
        End Get
    End Property
End Class
