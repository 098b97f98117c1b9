Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' Asks whether to install a new version now, later, or never. ApplicationUpdater reads the checked
''' radio button when the dialog returns OK.
''' </summary>
Public Class UpdaterDialog

	<Flags>
	Public Enum Options
		None = 0
		''' <summary>A required update cannot be skipped.</summary>
		DisableNotThisVersion = 1
	End Enum

	Public Sub New(ByVal notesHtml As String, ByVal version As Version, ByVal opts As Options, ByVal appName As String)

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Me.Text = $"{appName} Update Available"
		Me.lblTitle.Text = $"Version {version} of {appName} is available."
		Me.txtNotes.Text = HtmlToText(notesHtml)
		Me.rdNotThisVersion.Enabled = (opts And Options.DisableNotThisVersion) = Options.None
	End Sub

	''' <summary>
	''' The notes are shown as plain text: tags are dropped and entities decoded.
	''' </summary>
	Friend Shared Function HtmlToText(ByVal html As String) As String
		Return WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]*>", "")).Trim()
	End Function

End Class
