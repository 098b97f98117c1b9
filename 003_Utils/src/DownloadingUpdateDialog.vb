' Downloads and installs a ClickOnce update as soon as the dialog is constructed, showing progress
' and letting the user cancel. The constructor attaches progress and completion handlers to the
' deployment before starting UpdateAsync, and closing the form detaches them. The completion
' handler turns the outcome into the dialog result: OK on success, Cancel when aborted, Abort with
' an error message on failure.
Imports System.Deployment.Application
Imports System.Reflection
Public Class DownloadingUpdateDialog

	Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

	Private _deployment As ApplicationDeployment

	Public Sub New(ByVal deployment As ApplicationDeployment)

		_log.DebugFormat("New()")

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		_deployment = deployment
		AddHandler _deployment.UpdateCompleted, AddressOf UpdateCompleted
		AddHandler _deployment.UpdateProgressChanged, AddressOf UpdateProgressChanged
		' Both handlers are attached first, so no early progress or completion event is missed.
		_deployment.UpdateAsync()
	End Sub

	Private Sub DownloadingUpdateDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		' Detaching stops this deployment object from calling into the closed form during any
		' later update.
		RemoveHandler _deployment.UpdateCompleted, AddressOf UpdateCompleted
		RemoveHandler _deployment.UpdateProgressChanged, AddressOf UpdateProgressChanged
	End Sub

	Private Sub UpdateProgressChanged(sender As Object, args As DeploymentProgressChangedEventArgs)

		_log.DebugFormat("UpdateProgressChanged, perc={0}", args.ProgressPercentage)

		' Byte counts are shown in kilobytes and rounded by CLng, for example 1536 bytes becomes
		' 2K.
		Me.lblProgress.Text = String.Format("{0:D}K out of {1:D}K downloaded", CLng(args.BytesCompleted / 1024), CLng(args.BytesTotal / 1024))
		Me.prgDownloading.Value = args.ProgressPercentage

	End Sub

	Private Sub UpdateCompleted(sender As Object, args As System.ComponentModel.AsyncCompletedEventArgs)

		_log.Debug("UpdateCompleted(...)")

		Me.Close()

		If args.Cancelled Then
			Me.DialogResult = Windows.Forms.DialogResult.Cancel
		ElseIf args.Error IsNot Nothing Then
			_log.Error("Error in update", args.Error)
			Me.DialogResult = Windows.Forms.DialogResult.Abort
			MessageBox.Show("ERROR: Could not install the latest version of the application. Reason: " & ControlChars.Lf & args.Error.Message & ControlChars.Lf, "Error Updating Application", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			Me.DialogResult = Windows.Forms.DialogResult.OK
		End If
	End Sub


	Private Sub btnAbort_Click(sender As System.Object, e As System.EventArgs) Handles btnAbort.Click
		' Cancellation only requests a stop, and the dialog stays open until UpdateCompleted
		' reports it as cancelled.
		_deployment.UpdateAsyncCancel()

		Me.lblProgress.Text = "Aborting update"
		Me.btnAbort.Enabled = False
	End Sub

End Class
