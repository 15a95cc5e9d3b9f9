Imports System.ComponentModel

Namespace FaxRel.Connector
''' <summary>
''' Runs the connector's Connect off the UI thread while the user waits. Closes with OK when Connect
''' returns True; a failure is kept in Exception. Stop ends the wait.
''' </summary>
Friend Class WaitingForm
    Inherits Form

    Private m_oConnector As IConnector
    Private m_oException As Exception
    Private m_bForceStop As Boolean
    Private WithEvents m_oWorker As New BackgroundWorker()
    Private WithEvents btnStop As New Button()

    Public Sub New(ByVal connector As IConnector)
        m_oConnector = connector
        Me.Text = My.Resources.COMMON_SHORT_TITLE
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(300, 80)
        Dim oBar As New ProgressBar() With {.Style = ProgressBarStyle.Marquee, .Location = New Point(12, 12), .Size = New Size(276, 20)}
        btnStop.Text = "Stop"
        btnStop.Location = New Point(213, 45)
        Me.Controls.Add(oBar)
        Me.Controls.Add(btnStop)
    End Sub

    ''' <summary>
    ''' What Connect threw, or Nothing.
    ''' </summary>
    Public ReadOnly Property Exception() As Exception
        Get
            Return m_oException
        End Get
    End Property

    ''' <summary>
    ''' True when the user stopped the wait.
    ''' </summary>
    Public ReadOnly Property IsForceStop() As Boolean
        Get
            Return m_bForceStop
        End Get
    End Property

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        m_oWorker.RunWorkerAsync()
    End Sub

    Private Sub m_oWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles m_oWorker.DoWork
        e.Result = m_oConnector.Connect()
    End Sub

    Private Sub m_oWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles m_oWorker.RunWorkerCompleted
        If m_bForceStop Then
            Return
        End If
        If e.Error IsNot Nothing Then
            m_oException = e.Error
            Me.DialogResult = DialogResult.Cancel
        ElseIf CBool(e.Result) Then
            Me.DialogResult = DialogResult.OK
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStop.Click
        m_bForceStop = True
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
