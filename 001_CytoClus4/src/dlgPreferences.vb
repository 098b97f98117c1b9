Imports SolraVik.CytoSettings
Imports SolraVik.GUI

''' <summary>
''' The pages of the preferences dialog, in tab order.
''' </summary>
Public Enum PreferencesTabPages_t
    FileHandling
    Folders
    DataProcessing
    Plots
    ParticleViewer
    Remote
    Reset
End Enum

''' <summary>
''' The program's preferences. OK stores them in My.Settings (the plot settings are edited in
''' place) and leaves in the DialogResult_* flags what the main window has to redo for them.
''' </summary>
Public Class dlgPreferences

    Private _folders As DBFolders
    Private _wsc As WorkspaceController

    ''' <summary>Raised on OK when the database source folders were changed.</summary>
    Public Event resetDBfolders()

    Public Property DialogResult_clearWorkspace As Boolean
    Public Property DialogResult_needsFileReload As Boolean
    Public Property DialogResult_needsLayoutReset As Boolean
    Public Property DialogResult_needsSettingsReset As Boolean
    Public Property DialogResult_needsDBReset As Boolean
    Public Property InvalidateAllCroppedImages As Boolean

    Public Sub New(ByVal focusPage As PreferencesTabPages_t, ByVal pulseSettings As PulseGraphProps, ByVal dotSettings As DotPlotProps,
                   ByVal productName As String, ByVal folders As DBFolders, ByVal wsc As WorkspaceController)
        InitializeComponent()
        Me.Text = productName & " preferences"
        _folders = folders
        _wsc = wsc
        tabPages.SelectedIndex = focusPage

        cmbStartupFiles.Items.AddRange([Enum].GetValues(GetType(FileBehaviorOnStartup)).Cast(Of Object).ToArray())
        cmbStartupFiles.SelectedItem = My.Settings.fileOpenPreviousDataFiles
        chkSingleFileOpen.Checked = My.Settings.fileSingleFileOpen
        nudMaxParallelExport.Value = My.Settings.MaxParallelExport

        ctrlFolders.initAsync(_folders)

        cmbChannelViz.Items.AddRange([Enum].GetValues(GetType(ChannelAccessMode)).Cast(Of Object).ToArray())
        cmbChannelViz.SelectedItem = CType(My.Settings.ChannelViz, ChannelAccessMode)
        chkParticleReducer.Checked = My.Settings.EnableParticleReducer
        nudParticleReducer.Value = My.Settings.ParticleReducerAmount
        chkOverrideCoreSpeed.Checked = My.Settings.EnableOverrideCorespeed
        nudCoreSpeed.Value = CDec(My.Settings.OverrideCoreSpeed)
        chkOverrideBeamWidth.Checked = My.Settings.EnableOverrideBeamwidth
        nudBeamWidth.Value = CDec(My.Settings.OverrideBeamWidth)
        chkSpikeFilter.Checked = My.Settings.EnableAlterelIISpikeFilter

        pgPlots.SelectedObject = dotSettings
        pgParticleViewer.SelectedObject = pulseSettings

        cmbRemoteMode.Items.AddRange([Enum].GetValues(GetType(SolraVik.Remote.Mode)).Cast(Of Object).ToArray())
        cmbRemoteMode.SelectedItem = CType(My.Settings.RemoteServerMode, SolraVik.Remote.Mode)
        txtRemoteAddress.Text = My.Settings.RemoteServerAddress
        nudRemoteBandwidth.Value = My.Settings.RemoteServerBandwidth
        txtRemoteUser.Text = My.Settings.RemoteUsername

        ' A layout can only be reset when a workspace is open.
        chkResetLayout.Enabled = _wsc IsNot Nothing
    End Sub

    Private Async Sub btnAddFolder_Click(sender As Object, e As EventArgs) Handles btnAddFolder.Click
        Using dlg As New FolderBrowserDialog()
            dlg.Description = "Choose a folder of data files for the database"
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                Await ctrlFolders.addFolderAsync(dlg.SelectedPath)
            End If
        End Using
    End Sub

    Private Sub btnDefaultFolders_Click(sender As Object, e As EventArgs) Handles btnDefaultFolders.Click
        ctrlFolders.clearFoldersAsync()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        My.Settings.fileOpenPreviousDataFiles = CType(cmbStartupFiles.SelectedItem, FileBehaviorOnStartup)
        My.Settings.fileSingleFileOpen = chkSingleFileOpen.Checked
        My.Settings.MaxParallelExport = CInt(nudMaxParallelExport.Value)

        ' Another channel list makes the plots and sets of the workspace invalid.
        DialogResult_clearWorkspace = CInt(cmbChannelViz.SelectedItem) <> My.Settings.ChannelViz
        My.Settings.ChannelViz = CInt(cmbChannelViz.SelectedItem)

        ' These are applied to a data file when it loads.
        DialogResult_needsFileReload = chkParticleReducer.Checked <> My.Settings.EnableParticleReducer OrElse
            nudParticleReducer.Value <> My.Settings.ParticleReducerAmount OrElse
            chkOverrideCoreSpeed.Checked <> My.Settings.EnableOverrideCorespeed OrElse
            nudCoreSpeed.Value <> CDec(My.Settings.OverrideCoreSpeed) OrElse
            chkOverrideBeamWidth.Checked <> My.Settings.EnableOverrideBeamwidth OrElse
            nudBeamWidth.Value <> CDec(My.Settings.OverrideBeamWidth) OrElse
            chkSpikeFilter.Checked <> My.Settings.EnableAlterelIISpikeFilter
        My.Settings.EnableParticleReducer = chkParticleReducer.Checked
        My.Settings.ParticleReducerAmount = CInt(nudParticleReducer.Value)
        My.Settings.EnableOverrideCorespeed = chkOverrideCoreSpeed.Checked
        My.Settings.OverrideCoreSpeed = CSng(nudCoreSpeed.Value)
        My.Settings.EnableOverrideBeamwidth = chkOverrideBeamWidth.Checked
        My.Settings.OverrideBeamWidth = CSng(nudBeamWidth.Value)
        My.Settings.EnableAlterelIISpikeFilter = chkSpikeFilter.Checked

        My.Settings.RemoteServerMode = CInt(cmbRemoteMode.SelectedItem)
        My.Settings.RemoteServerAddress = txtRemoteAddress.Text
        My.Settings.RemoteServerBandwidth = CInt(nudRemoteBandwidth.Value)
        My.Settings.RemoteUsername = txtRemoteUser.Text

        DialogResult_needsLayoutReset = chkResetLayout.Checked
        DialogResult_needsSettingsReset = chkResetSettings.Checked
        DialogResult_needsDBReset = chkResetDBColumns.Checked

        If ctrlFolders.Changed Then
            RaiseEvent resetDBfolders()
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
