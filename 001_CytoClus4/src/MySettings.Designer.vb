<Global.System.Runtime.CompilerServices.CompilerGenerated(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.7.0.0"), _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase

    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property calcParametersAtOpening() As Boolean
        Get
            Return CType(Me("calcParametersAtOpening"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("calcParametersAtOpening") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property checkSensordataAtFileLoad() As Boolean
        Get
            Return CType(Me("checkSensordataAtFileLoad"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("checkSensordataAtFileLoad") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastWorkspacePath() As String
        Get
            Return CType(Me("lastWorkspacePath"), String)
        End Get
        Set(ByVal value As String)
            Me("lastWorkspacePath") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastExportPath() As String
        Get
            Return CType(Me("lastExportPath"), String)
        End Get
        Set(ByVal value As String)
            Me("lastExportPath") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property cropImagesAtFileLoading() As Boolean
        Get
            Return CType(Me("cropImagesAtFileLoading"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("cropImagesAtFileLoading") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property RemoteServerAddress() As String
        Get
            Return CType(Me("RemoteServerAddress"), String)
        End Get
        Set(ByVal value As String)
            Me("RemoteServerAddress") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property RemoteServerMode() As Integer
        Get
            Return CType(Me("RemoteServerMode"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("RemoteServerMode") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1000")> _
    Public Property RemoteServerBandwidth() As Integer
        Get
            Return CType(Me("RemoteServerBandwidth"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("RemoteServerBandwidth") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property RemoteUsername() As String
        Get
            Return CType(Me("RemoteUsername"), String)
        End Get
        Set(ByVal value As String)
            Me("RemoteUsername") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property RemoteUserPassword() As String
        Get
            Return CType(Me("RemoteUserPassword"), String)
        End Get
        Set(ByVal value As String)
            Me("RemoteUserPassword") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property ShowDensities() As Boolean
        Get
            Return CType(Me("ShowDensities"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("ShowDensities") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property ShowRawData() As Boolean
        Get
            Return CType(Me("ShowRawData"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("ShowRawData") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property ChannelViz() As Integer
        Get
            Return CType(Me("ChannelViz"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("ChannelViz") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastFileOpenPath() As String
        Get
            Return CType(Me("lastFileOpenPath"), String)
        End Get
        Set(ByVal value As String)
            Me("lastFileOpenPath") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastIIFPath() As String
        Get
            Return CType(Me("lastIIFPath"), String)
        End Get
        Set(ByVal value As String)
            Me("lastIIFPath") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property TimePlotTimeKind() As Integer
        Get
            Return CType(Me("TimePlotTimeKind"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("TimePlotTimeKind") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("100")> _
    Public Property ParticleReducer() As Integer
        Get
            Return CType(Me("ParticleReducer"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("ParticleReducer") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("2")> _
    Public Property OverrideCoreSpeed() As Single
        Get
            Return CType(Me("OverrideCoreSpeed"), Single)
        End Get
        Set(ByVal value As Single)
            Me("OverrideCoreSpeed") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("5")> _
    Public Property OverrideBeamWidth() As Single
        Get
            Return CType(Me("OverrideBeamWidth"), Single)
        End Get
        Set(ByVal value As Single)
            Me("OverrideBeamWidth") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property EnableOverrideCorespeed() As Boolean
        Get
            Return CType(Me("EnableOverrideCorespeed"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EnableOverrideCorespeed") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property EnableOverrideBeamwidth() As Boolean
        Get
            Return CType(Me("EnableOverrideBeamwidth"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EnableOverrideBeamwidth") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastOpenedFile() As String
        Get
            Return CType(Me("lastOpenedFile"), String)
        End Get
        Set(ByVal value As String)
            Me("lastOpenedFile") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property CallUpgrade() As Boolean
        Get
            Return CType(Me("CallUpgrade"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("CallUpgrade") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property MostRecentDatafiles() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("MostRecentDatafiles"), Global.System.Collections.Specialized.StringCollection)
        End Get
        Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
            Me("MostRecentDatafiles") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property MostRecentWorkspaces() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("MostRecentWorkspaces"), Global.System.Collections.Specialized.StringCollection)
        End Get
        Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
            Me("MostRecentWorkspaces") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastMachineSerNr() As String
        Get
            Return CType(Me("lastMachineSerNr"), String)
        End Get
        Set(ByVal value As String)
            Me("lastMachineSerNr") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property imageSaveLastFilterIdx() As Integer
        Get
            Return CType(Me("imageSaveLastFilterIdx"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("imageSaveLastFilterIdx") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property lastImageSavePath() As String
        Get
            Return CType(Me("lastImageSavePath"), String)
        End Get
        Set(ByVal value As String)
            Me("lastImageSavePath") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property imageSaveOriginal() As Boolean
        Get
            Return CType(Me("imageSaveOriginal"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSaveOriginal") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property imageSaveCropped() As Boolean
        Get
            Return CType(Me("imageSaveCropped"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSaveCropped") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property imageSavePulsePlot() As Boolean
        Get
            Return CType(Me("imageSavePulsePlot"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSavePulsePlot") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property imageSaveShowScaleBars() As Boolean
        Get
            Return CType(Me("imageSaveShowScaleBars"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSaveShowScaleBars") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property IIFShowScaleBar() As Boolean
        Get
            Return CType(Me("IIFShowScaleBar"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("IIFShowScaleBar") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("100000")> _
    Public Property ParticleReducerAmount() As Integer
        Get
            Return CType(Me("ParticleReducerAmount"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("ParticleReducerAmount") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property EnableParticleReducer() As Boolean
        Get
            Return CType(Me("EnableParticleReducer"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EnableParticleReducer") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property ExportSettings() As Global.SolraVik.MeasurementSettings.ExportSettings
        Get
            Return CType(Me("ExportSettings"), Global.SolraVik.MeasurementSettings.ExportSettings)
        End Get
        Set(ByVal value As Global.SolraVik.MeasurementSettings.ExportSettings)
            Me("ExportSettings") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property currentDBFilter() As String
        Get
            Return CType(Me("currentDBFilter"), String)
        End Get
        Set(ByVal value As String)
            Me("currentDBFilter") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Property DBFilters() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("DBFilters"), Global.System.Collections.Specialized.StringCollection)
        End Get
        Set(ByVal value As Global.System.Collections.Specialized.StringCollection)
            Me("DBFilters") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("True")> _
    Public Property EnableAlterelIISpikeFilter() As Boolean
        Get
            Return CType(Me("EnableAlterelIISpikeFilter"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("EnableAlterelIISpikeFilter") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property imageSaveLimitWidth() As Boolean
        Get
            Return CType(Me("imageSaveLimitWidth"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSaveLimitWidth") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("1920")> _
    Public Property imageSaveMaxWidth() As Integer
        Get
            Return CType(Me("imageSaveMaxWidth"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("imageSaveMaxWidth") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property imageSaveBackground() As Boolean
        Get
            Return CType(Me("imageSaveBackground"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSaveBackground") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property fileSingleFileOpen() As Boolean
        Get
            Return CType(Me("fileSingleFileOpen"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("fileSingleFileOpen") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property CSV_valueSeparator() As String
        Get
            Return CType(Me("CSV_valueSeparator"), String)
        End Get
        Set(ByVal value As String)
            Me("CSV_valueSeparator") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property CSV_decimalSeparator() As String
        Get
            Return CType(Me("CSV_decimalSeparator"), String)
        End Get
        Set(ByVal value As String)
            Me("CSV_decimalSeparator") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("AskUser")> _
    Public Property fileOpenPreviousDataFiles() As FileBehaviorOnStartup
        Get
            Return CType(Me("fileOpenPreviousDataFiles"), FileBehaviorOnStartup)
        End Get
        Set(ByVal value As FileBehaviorOnStartup)
            Me("fileOpenPreviousDataFiles") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("")> _
    Public Property ExportSettingsFile() As String
        Get
            Return CType(Me("ExportSettingsFile"), String)
        End Get
        Set(ByVal value As String)
            Me("ExportSettingsFile") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property ExportDialogVisibleTab() As Integer
        Get
            Return CType(Me("ExportDialogVisibleTab"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("ExportDialogVisibleTab") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("0")> _
    Public Property MaxParallelExport() As Integer
        Get
            Return CType(Me("MaxParallelExport"), Integer)
        End Get
        Set(ByVal value As Integer)
            Me("MaxParallelExport") = value
        End Set
    End Property

    <Global.System.Configuration.UserScopedSettingAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Configuration.DefaultSettingValueAttribute("False")> _
    Public Property imageSaveShowParticleId() As Boolean
        Get
            Return CType(Me("imageSaveShowParticleId"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me("imageSaveShowParticleId") = value
        End Set
    End Property
End Class
