Public Class ReleaseNotesDialog

	Public Sub New(ByVal html As String)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.txtNotes.Text = UpdaterDialog.HtmlToText(html)
	End Sub

End Class
