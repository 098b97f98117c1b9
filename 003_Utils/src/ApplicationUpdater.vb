Imports System.Deployment.Application
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection

''' <summary>
''' Helper class used to download and display release notes dialogs within a VisualBasic Winforms ClickOnce application. 
''' It is inteded to be used together with the UpdaterDialog.vb form.
''' When deploying, make sure to add a file called "ReleaseNotes.html" to your applications published files as a data file. 
''' The file ReleaseNotes.html should contain a html file with your release notes. Enclose each version in a span tag with 
''' the id set to the version number. The start tag must be on the form &lt;span class="version" id="1.0.0.0"&gt;, 
''' i e it must not contain spaces in the version number and all version components must be explicitly set to something 
''' (no {major}.{minor}.*.* bogus). For example &lt;span class="version" id="1.0.1276.23405"&gt;&lt;/span&gt; Version notes etc ....
''' </summary>
Public NotInheritable Class ApplicationUpdater

	''' <summary>
	''' Contols how carefully the app update check will be done.
	''' </summary>
	Public Enum Options
		''' <summary>Update will be done and the dialog shown every time</summary>
		Force
		''' <summary>Update will only be if the uppdater has not been set to cancel or the deployed version has been ignored.</summary>
		UserChoice
	End Enum


	''' <summary>
	''' Always place the release notes file in the data-folder (the data folder is the application folder.. wierd) with this name.
	''' </summary>
	Public Const RELEASE_NOTES As String = "ReleaseNotes.html"

	Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

	''' <summary>
	''' Only shared members are exposed, so instances are never created.
	''' </summary>
	Private Sub New()
	End Sub

	''' <summary>
	''' Create check for update on background thread and display dialogs on gui thread.
	''' </summary>
	Public Shared Sub CheckUpdateAsync(ByVal opt As Options, ByVal deployment As ApplicationDeployment, ByVal appName As String, ByVal isNetworkDeployed As Boolean)

		_log.DebugFormat("CheckUpdateAsync()")

		If Not isNetworkDeployed Then
			_log.DebugFormat("Not network deployed!")
			If opt = Options.Force Then
				MessageBox.Show("The application is not network deployed so an update check is impossible.", "Not Network Deployed", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
			Return
		End If

		' Force skips this gate. Otherwise the check is skipped while the stored next-check date
		' is still after today.
		If opt <> Options.Force AndAlso My.Settings.UpgradeNextCheckDate > Date.Now.Date Then
			_log.DebugFormat("Allready Checked Today!")
			Return
		End If

		' With no skipped version stored, the installed version is the floor, so any newer
		' available version passes the check below.
		Dim ignoredVersion = deployment.CurrentVersion
		If Not String.IsNullOrEmpty(My.Settings.UpgradeVersion) Then
			' A stored value that cannot be parsed as a version makes this constructor throw
			' before any thread starts.
			ignoredVersion = New Version(My.Settings.UpgradeVersion)
		End If


		' The lambda captures opt, deployment, ignoredVersion and appName, so nothing is read from
		' settings until the thread runs.
		Dim updaterThread As New Threading.Thread(
			Sub()
				Try
					Dim Info As UpdateCheckInfo = Nothing
					Try
						Info = deployment.CheckForDetailedUpdate(False)
					Catch ex As Exception
						' A failed check is logged at Info level and the thread ends without
						' telling the user.
						_log.Info("Could not get update info", ex)
						Return
					End Try

					If Not Info.UpdateAvailable Then
						_log.DebugFormat("Application is up to date!")
						Return
					End If

					If opt <> Options.Force AndAlso Info.AvailableVersion <= ignoredVersion Then
						_log.DebugFormat("New versions is not newer then the one the user choose to ignore!")
						My.Settings.UpgradeNextCheckDate = Date.Now.Date.AddDays(1)
						Return
					End If

					Dim filteredReleaseNotes = DownloadAndFilterReleaseNotes(deployment.UpdateLocation, deployment.CurrentVersion, Info.AvailableVersion)
					Dim updated = ShowUpdaterDialog(deployment, filteredReleaseNotes, Info.AvailableVersion, Info.IsUpdateRequired, appName)
					If updated Then
						MessageBox.Show("The application has been updated. To activate the new application you must exit and restart the application", "Restart Application", MessageBoxButtons.OK)
					End If
				Catch ex As Exception
					_log.Error("Exception in updater thread!", ex)
				End Try
			End Sub)
		' Forms and message boxes shown from this thread need a single-threaded apartment. The
		' thread is also a foreground thread, so an open dialog keeps the process alive.
		updaterThread.SetApartmentState(Threading.ApartmentState.STA)
		updaterThread.Start()

	End Sub


	''' <summary>
	''' Runs sync on main thread and restarts application if upgarded. Should only be run manually by the user.
	''' </summary>
	Public Shared Function CheckUpdate(ByVal opt As Options, ByVal deployment As ApplicationDeployment, ByVal appName As String, ByVal isNetworkDeployed As Boolean) As Boolean

		_log.DebugFormat("CheckUpdate()")

		If Not isNetworkDeployed Then
			_log.DebugFormat("Not network deployed!")
			If opt = Options.Force Then
				MessageBox.Show("The application is not network deployed so an update check is impossible.", "Not Network Deployed", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
			Return False
		End If

		If opt <> Options.Force AndAlso My.Settings.UpgradeNextCheckDate > Date.Now.Date Then
			_log.DebugFormat("Allready Checked Today!")
			Return False
		End If

		Dim ignoredVersion = deployment.CurrentVersion
		If Not String.IsNullOrEmpty(My.Settings.UpgradeVersion) Then
			ignoredVersion = New Version(My.Settings.UpgradeVersion)
		End If

		Dim Info As UpdateCheckInfo = Nothing
		Try
			Info = deployment.CheckForDetailedUpdate(False)
		Catch ex As Exception
			' A forced check rethrows so the caller sees the failure. Automatic checks fail
			' quietly with False.
			If opt = Options.Force Then
				Throw
			Else
				_log.Info("Could not get update info", ex)
				Return False
			End If
		End Try

		If Not Info.UpdateAvailable Then
			_log.DebugFormat("Application is up to date!")
			If opt = Options.Force Then
				MessageBox.Show($"{appName} is up to date.", "Update Check", MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
			Return False
		End If

		If opt <> Options.Force AndAlso Info.AvailableVersion <= ignoredVersion Then
			_log.DebugFormat("New versions is not newer then the one the user choose to ignore!")
			My.Settings.UpgradeNextCheckDate = Date.Now.Date.AddDays(1)
			Return False
		End If

		Dim filteredReleaseNotes = DownloadAndFilterReleaseNotes(deployment.UpdateLocation, deployment.CurrentVersion, Info.AvailableVersion)
		Dim updated = ShowUpdaterDialog(deployment, filteredReleaseNotes, Info.AvailableVersion, Info.IsUpdateRequired, appName)
		If updated Then
			' True only when the user agrees to exit. The caller is responsible for exiting.
			Return MessageBox.Show("The application has been updated. To activate the new version you must exit the application and start it again. " & Environment.NewLine & Environment.NewLine & "Exit the application now?", "Restart Application", MessageBoxButtons.YesNo) = DialogResult.Yes
		End If

		Return False
	End Function

	Private Shared Function DownloadAndFilterReleaseNotes(updateLocation As Uri, currentVersion As Version, availableVersion As Version) As String
		Dim url As Uri = CreateReleaseNotesUrl(updateLocation, availableVersion)
		Dim releaseNotes As String = String.Empty
		Try
			Using wc As New WebClient
				releaseNotes = wc.DownloadString(url)
			End Using
		Catch ex As Exception
			' The URL is attached so the logged exception shows which location failed.
			ex.Data.Add("URL", url)
			Throw
		End Try
		Return FilterReleaseNotes(releaseNotes, currentVersion)
	End Function

	Private Shared Function ShowUpdaterDialog(deployment As ApplicationDeployment, filteredReleaseNotes As String, availableVersion As Version, updateRequired As Boolean, appName As String) As Boolean

		Dim options As UpdaterDialog.Options = UpdaterDialog.Options.None
		If updateRequired Then
			' A required update cannot be skipped.
			options = options Or UpdaterDialog.Options.DisableNotThisVersion
		End If

		Using dlg As New UpdaterDialog(filteredReleaseNotes, availableVersion, options, appName)
			If dlg.ShowDialog = DialogResult.OK Then
				' Any OK result postpones the next automatic check to tomorrow, whichever choice
				' was made. Cancel leaves settings unchanged.
				My.Settings.UpgradeNextCheckDate = Date.Now.Date.AddDays(1)
				My.Settings.Save()
				If dlg.rdInstall.Checked Then
					Using dlgUpdater As New DownloadingUpdateDialog(deployment)
						' Only a completed download returns True. Abort or Cancel falls through to
						' the save and returns False.
						If dlgUpdater.ShowDialog = DialogResult.OK Then
							Return True
						End If
					End Using
				ElseIf dlg.rdLater.Checked Then
					' do nothing
				ElseIf dlg.rdNotThisVersion.Checked Then
					' Later automatic checks compare against this value.
					My.Settings.UpgradeVersion = availableVersion.ToString
				End If
				My.Settings.Save()
			End If
		End Using

		Return False
	End Function

	Public Shared Sub DisplayReleaseNotes(ByVal deployment As ApplicationDeployment, ByVal isNetworkDeployed As Boolean)

		_log.DebugFormat("DisplayeReleaseNotes()")

		If Not isNetworkDeployed Then
			_log.DebugFormat("Not network deployed!")
			MessageBox.Show("The application is not network deployed, displaying release notes is not possible.", "Not Network Deployed", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Return
		End If

		' The local copy holds every version's notes, unfiltered.
		Dim releaseNotes As String = System.IO.File.ReadAllText(Path.Combine(deployment.DataDirectory, RELEASE_NOTES))
		Using dlg As New ReleaseNotesDialog(releaseNotes)
			dlg.ShowDialog()
		End Using

	End Sub

	Private Shared Function CreateReleaseNotesUrl(ByVal updLocation As Uri, v As Version) As Uri
		' Aaasss. The {Major, Minor, Build, MinorRevision} of the Version decides where under the "Application Files"
		' Click & Once puts the release notes document. Not only that, but it seems that a document is placed on 
		' {Major, Minor, *, *} and that only changes in {*, *, Build, MinorRevision} triggers a "new version", go figure. 
		' So here we only reflect those that trigger a new version or change the actually release notes version.
		Dim bldr As New UriBuilder(updLocation)
		Dim currentPath = bldr.Path
		Dim directory = Path.GetDirectoryName(currentPath)
		Dim appName = Path.GetFileNameWithoutExtension(currentPath)
		bldr.Path = Path.Combine(directory, "Application Files", $"{appName}_{v.Major}_{v.Minor}_{v.Build}_{v.MinorRevision}", "ReleaseNotes.html.deploy")
		Return bldr.Uri
	End Function

	Private Shared Function FilterReleaseNotes(releaseNotes As String, currentVersion As Version) As String
		_log.DebugFormat("FilterReleaseNotes( releaseNotes=???, currentVersion={0})", currentVersion)

		Dim sb As New StringBuilder
		' Matches only class before id, double quotes and exactly four numeric parts, with no
		' other attributes.
		Dim startTagRe As New Regex("<span\s*class=""version""\s*id=""(\d+)\.(\d+)\.(\d+)\.(\d+)"">")
		Dim endTagRe As New Regex("</span>")

		Dim pos As Integer = 0
		' Each pass copies the text before the next version span, plus the span itself only when
		' it is newer than the installed version.
		While pos < releaseNotes.Length
			Dim mtch As Match = startTagRe.Match(releaseNotes, pos)
			If Not mtch.Success Then
				' Text after the last version span is always kept.
				sb.Append(releaseNotes, pos, releaseNotes.Length - pos)
				Exit While
			End If

			' A part too large for Integer makes CInt throw an OverflowException.
			Dim v As New Version(
				CInt(mtch.Groups(1).Value),
				CInt(mtch.Groups(2).Value),
				CInt(mtch.Groups(3).Value),
				CInt(mtch.Groups(4).Value))
			Dim begPos As Integer = mtch.Index
			_log.DebugFormat("Found span,version='{0}'", v)

			' The first "</span>" after the start tag ends the block, so a version's notes must
			' not contain another span.
			Dim mtch2 = endTagRe.Match(releaseNotes, begPos + mtch.Groups(0).Length)
			If Not mtch2.Success Then
				Throw New Exception(String.Format("Could not find end of span, span start='{0}'", begPos))
			End If
			Dim endPos As Integer = mtch2.Index

			If v <= currentVersion Then
				sb.Append(releaseNotes, pos, begPos - pos)
			Else
				sb.Append(releaseNotes, pos, endPos + mtch2.Groups(0).Length - pos)
			End If

			pos = endPos + mtch2.Groups(0).Length
		End While

		Return sb.ToString
	End Function

End Class
