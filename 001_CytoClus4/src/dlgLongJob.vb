' Runs a caller-supplied DoWork handler on a BackgroundWorker as soon as the dialog loads, and
' shows its progress and final outcome. The constructor attaches the handler, then Load starts the
' worker. Progress reports from the work update the bar, the label and the log. Completion either
' closes the dialog or enables OK, depending on the WhenFinished setting.
Option Strict On
Option Infer On

Imports System.ComponentModel


Public Class dlgLongJob
    Private _whenFinished As WhenFinished
    Private _work As DoWorkEventHandler

    Public Sub New(ByVal windowTitle As String, ByVal work As DoWorkEventHandler,
                       ByVal finishedAction As WhenFinished,
                       ByVal allowCancel As Cancel, Optional ByVal logAct As LogAction = LogAction.ShowLog)
        InitializeComponent()
        Me.Text = windowTitle
        _whenFinished = finishedAction
        _work = work
        If allowCancel = Cancel.Allowed Then
            Me.jobWorker.WorkerSupportsCancellation = True
            Me.btnCancel.Enabled = True
        Else
            Me.jobWorker.WorkerSupportsCancellation = True
            Me.btnCancel.Enabled = False
        End If
        Me.btnOK.Enabled = False
        ' In AutoClose mode the dialog closes itself, so OK is never needed.
        Me.btnOK.Visible = Not (_whenFinished = WhenFinished.AutoClose)
        If logAct = LogAction.HideLog Then
            Me.tbLog.Visible = False
            ' Shrinks the window by the hidden log's height so no empty space is left.
            Me.Height -= Me.tbLog.Height
        End If
        ' The handler is attached here so it is in place before Load calls RunWorkerAsync.
        AddHandler jobWorker.DoWork, _work
    End Sub

    Private Sub dlgLongJob_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        jobWorker.RunWorkerAsync()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.lblMessage.Text = "Cancel pending..."
        ' CancelAsync only sets CancellationPending, so Cancelled becomes true only if the work
        ' checks that flag and sets e.Cancel.
        jobWorker.CancelAsync()
        Me.btnCancel.Enabled = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub jobWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles jobWorker.ProgressChanged
        ' Clamps the reported percent, so 130 shows as 100 and -5 as 0.
        Me.JobProgress.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage))
        Dim msg = CStr(e.UserState)
        Me.lblMessage.Text = msg
        tbLog.AppendText(msg & Environment.NewLine)
    End Sub

    Private Sub jobWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles jobWorker.RunWorkerCompleted
        ' This runs after normal end, cancel or an exception alike, and shows which one it was.
        If e.Error IsNot Nothing Then
            Me.lblMessage.Text = "Failed: " & e.Error.Message
            tbLog.AppendText(e.Error.ToString() & Environment.NewLine)
        ElseIf e.Cancelled Then
            Me.lblMessage.Text = "Cancelled."
        Else
            Me.lblMessage.Text = "Finished."
        End If
        If _whenFinished = WhenFinished.AutoClose Then
            ' Only a failure changes DialogResult, which lets the caller tell an error apart after
            ' the dialog closes itself.
            If e.Error IsNot Nothing Then Me.DialogResult = DialogResult.Abort
            Me.Close()
        Else
            ' OK is enabled only now, so the user cannot close the dialog through it while the job
            ' is still running.
            Me.btnOK.Enabled = True
        End If
    End Sub
End Class
