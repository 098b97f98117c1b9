' Shows a dialog for choosing which exports to run on a batch of files and with which sets,
' channels, parameters, formats and statistics, and keeps those choices in an ExportSettings
' object. The constructor builds plain item lists from the given sets, the visible channels and
' ChannelData.ParameterNames, and Load puts those same item objects into the checked list boxes.
' SetSettings copies settings into the items' Selected flags and the controls, then into the check
' marks. GetSettings does the reverse, running the list boxes into the flags and then the flags
' into the settings, on close and on save. Item arrays and list box entries share their indexes,
' so they must be filled in the same order. Settings can be saved to and loaded from .c4e XML
' files, and a failed load puts back the previous settings.
Imports Utils
Imports SolraVik.MeasurementSettings
Imports SolraVik.CytoSettings
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling.Channel

Namespace GUI
Public Class dlgDBExportNew

#Region "Classes for checked listboxes"

    ''' <summary>
    ''' One checkable entry. Description is the text the list box shows and the name stored in the
    ''' settings for sets, channels and parameters. Selected is only a go-between: GetListBoxItems
    ''' fills it from the check marks and SetListBoxItems pushes it back.
    ''' </summary>
    Private Class CheckedListboxItem
        Public Description As String
        Public Selected As Boolean

        ''' <summary>
        ''' A CheckedListBox shows each item through ToString, so Description is what the user sees.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    ''' <summary>
    ''' Type maps the entry to one flag of ExportSettings in GetSettings and SetSettings. Page is
    ''' the tab shown when the entry is selected in clbExports. Format and calculation entries leave
    ''' Page unset.
    ''' </summary>
    Private Class ExportItem
        Inherits CheckedListboxItem

        Public Type As ExportType
        Public Page As TabPage
    End Class

    ''' <summary>
    ''' One enum serves three groups: export kinds (0 to 8), output formats (9 to 11) and statistics
    ''' calculations (12 to 15). The integer startTab given to the constructor is stored as one of
    ''' these values.
    ''' </summary>
    Private Enum ExportType
        Summary = 0
        RawPulseshapes = 1
        ListmodeParameters = 2
        AuxilarySensorLogs = 3
        IIFimages = 4
        MeanParameters = 5
        OverviewImage = 6
        GPSdata = 7
        CYZfile = 8

        ExportFormatCSV = 9
        ExportFormatMAT = 10
        ExportFormatFCS = 11

        ExportStatisticsMin = 12
        ExportStatisticsMax = 13
        ExportStatisticsMean = 14
        ExportStatisticsSD = 15
    End Enum
#End Region

    ''' <summary>
    ''' Path of the last loaded or saved .c4e file. It starts as the value passed in and seeds the
    ''' folder and name of the file dialogs.
    ''' </summary>
    Private _settingsFile As String = "" ' filename of .c4e settings file
    ''' <summary>
    ''' Copied into the settings' delimiter and DecimalSeparator by GetSettings. A loaded settings
    ''' file replaces both.
    ''' </summary>
    Private _valueSeperator As String = "" ' value seperator
    Private _decimalSeperator As String = ""
    ''' <summary>
    ''' GetSettings sets this to the Type of the export selected when the dialog closes or saves, so
    ''' a caller can reopen on the same tab through TabVisible.
    ''' </summary>
    Private _tabVisible As ExportType ' Tab to show when the dialog is made visible
    ''' <summary>
    ''' GetSettings writes the dialog state into this object and SetSettings reads from it.
    ''' LoadSettings swaps in a deserialized instance.
    ''' </summary>
    Private _exportSettings As ExportSettings

    ''' <summary>
    ''' The order is fixed by the constructor. Entry i is also item i of clbExports, which the
    ''' selection handler and GetSettings use to find the Type and Page.
    ''' </summary>
    Private Exports() As ExportItem 'Exports
    ''' <summary>
    ''' For these lists, Description holds the set, channel or parameter name. GetSelectedItems
    ''' turns the checked entries into the name arrays kept in the settings.
    ''' </summary>
    Private Sets As New List(Of CheckedListboxItem)
    Private ListmodeChannels As New List(Of CheckedListboxItem) ' Possible data channels
    Private ListmodeParameters As New List(Of CheckedListboxItem) ' Possible listmode parameters
    Private ListmodeFormats() As ExportItem ' Possible formats for listmode data
    Private StatisticsChannels As New List(Of CheckedListboxItem) ' Possible data channels for statistics
    Private StatisticsParameters As New List(Of CheckedListboxItem) ' Possible statistics parameters
    Private StatisticsCalculations() As ExportItem ' Possible statistics calculations
    Private StatisticsFormats() As ExportItem ' Possible formats for statistics

    ''' <summary>
    ''' Both are filled by GetFileDialogDirAndName just before each save or open dialog is shown.
    ''' </summary>
    Private SettingsFileName As String ' name of settings file to load/save
    Private SettingsFileDirectory As String ' init dir of filedialog
    Private ReadOnly _cytoSettings As SolraVikSetting
    ''' <summary>
    ''' True only when the dialog was closed with btnRunInteractive. OK sets it to False and Cancel
    ''' leaves it as it was. Callers read it after the dialog closes.
    ''' </summary>
    Public ReadOnly Property RunInteractive As Boolean
        Get
            Return _runInteractive
        End Get
    End Property

    Private _runInteractive As Boolean

    ''' <summary>
    ''' Builds the item lists but leaves the list boxes empty; Load fills them. Only set names and
    ''' visible channel names are taken. nFiles is only displayed, and the separators and settings
    ''' path are kept for GetSettings and the file dialogs.
    ''' </summary>
    Public Sub New(ExportSettings As ExportSettings, channelList As List(Of ChannelWrapper), ByVal nFiles As Integer,
                   Sets As SetsList, cytoSettings As SolraVikSetting, ByVal startTab As Integer,
                   valueSeperator As String, decimalSeperator As String, ByVal settingsFile As String, ByVal showInteractive As Boolean)
        InitializeComponent()

        ' Gives the tab headers a size of 0 by 1 pixels, so pages are switched through the
        ' selection in clbExports rather than by clicking headers.
        tcExportSettings.ItemSize = New System.Drawing.Size(0, 1)

        _exportSettings = ExportSettings
        _tabVisible = startTab
        _cytoSettings = cytoSettings
        _valueSeperator = valueSeperator
        _decimalSeperator = decimalSeperator
        _settingsFile = settingsFile

        ' Determine what sets, channels, parameters and formats are available
        For Each s In [Sets] : AddSet(s.Name) : Next
        For Each c In channelList
            If c.ChannelInfo.visible Then AddChannel(c.ChannelInfo.name)
        Next
        For Each p In ChannelData.ParameterNames : AddParameter(p) : Next

        ' This list fixes the display order of clbExports, which differs from the enum order.
        ' SelectExportSettings searches by Type, so the order here does not matter for picking a
        ' tab.
        Dim items As New List(Of ExportItem)()
        items.Add(New ExportItem() With {.Type = ExportType.Summary, .Description = "Summary Text file", .Selected = False, .Page = tabSummaryTextFile})
        items.Add(New ExportItem() With {.Type = ExportType.ListmodeParameters, .Description = "Listmode parameters", .Selected = False, .Page = tabListmodeParameters})
        items.Add(New ExportItem() With {.Type = ExportType.MeanParameters, .Description = "Statistics per set", .Selected = False, .Page = tabStatisticsPerSet})
        items.Add(New ExportItem() With {.Type = ExportType.IIFimages, .Description = "IIF images", .Selected = False, .Page = tabIIFimages})
        items.Add(New ExportItem() With {.Type = ExportType.OverviewImage, .Description = "Generate overview image", .Selected = False, .Page = tabGenerateOverviewImage})
        items.Add(New ExportItem() With {.Type = ExportType.CYZfile, .Description = "CYZ File (for set)", .Selected = False, .Page = tabCYZdata})
        items.Add(New ExportItem() With {.Type = ExportType.GPSdata, .Description = "GPS Data", .Selected = False, .Page = tabGPSData})
        items.Add(New ExportItem() With {.Type = ExportType.AuxilarySensorLogs, .Description = "Auxilary sensor logs", .Selected = False, .Page = tabAuxilarySensorLogs})
        items.Add(New ExportItem() With {.Type = ExportType.RawPulseshapes, .Description = "Pulse shapes", .Selected = False, .Page = tabRawPulseshapes})
        Me.Exports = items.ToArray()

        ' The listmode formats on offer. GetSettings maps each one by Type to ListMode_csv,
        ' ListMode_fcs or ListMode_mat.
        Me.ListmodeFormats = New ExportItem() {
            New ExportItem() With {.Type = ExportType.ExportFormatCSV, .Description = "CSV", .Selected = False},
            New ExportItem() With {.Type = ExportType.ExportFormatFCS, .Description = "FCS", .Selected = False},
            New ExportItem() With {.Type = ExportType.ExportFormatMAT, .Description = "MAT", .Selected = False}
        }

        Me.StatisticsCalculations = New ExportItem() {
           New ExportItem() With {.Type = ExportType.ExportStatisticsMin, .Description = "Min", .Selected = False},
           New ExportItem() With {.Type = ExportType.ExportStatisticsMax, .Description = "Max", .Selected = False},
           New ExportItem() With {.Type = ExportType.ExportStatisticsMean, .Description = "Mean", .Selected = False},
           New ExportItem() With {.Type = ExportType.ExportStatisticsSD, .Description = "SD", .Selected = False}
       }

        ' Only CSV is offered as a statistics format.
        Me.StatisticsFormats = New ExportItem() {
            New ExportItem() With {.Type = ExportType.ExportFormatCSV, .Description = "CSV", .Selected = False}
        }

        Me.lblSelectedFiles.Text = "Selected files: " & nFiles.ToString()

        ' With the button hidden, RunInteractive can become true only when the caller asked for
        ' it.
        Me.btnRunInteractive.Visible = showInteractive
    End Sub

    ''' <summary>
    ''' The list boxes receive the same objects held in the arrays and lists, in the same order.
    ''' That index match is what SetListBoxItems and GetListBoxItems rely on.
    ''' </summary>
    Private Sub dlgDBExportNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Add the channels, parameters and formats to the list boxes
        Me.clbExports.Items.AddRange(Me.Exports)
        Me.clbSets.Items.AddRange(Me.Sets.ToArray)
        Me.clbListmodeChannels.Items.AddRange(Me.ListmodeChannels.ToArray)
        Me.clbListmodeParameters.Items.AddRange(Me.ListmodeParameters.ToArray)
        Me.clbListmodeFormat.Items.AddRange(Me.ListmodeFormats)
        Me.clbStatisticsChannels.Items.AddRange(Me.StatisticsChannels.ToArray)
        Me.clbStatisticsParameters.Items.AddRange(Me.StatisticsParameters.ToArray)
        Me.clbStatisticsCalculations.Items.AddRange(Me.StatisticsCalculations)
        Me.clbStatisticsFormats.Items.AddRange(Me.StatisticsFormats)

        ' Select the first export option
        clbExports.SelectedIndex = 0

        ' Select the first image format
        Me.cbOverviewImageFormat.SelectedIndex = 0
        ' Gives each image format combo a value before SetSettings overwrites its Text from the
        ' stored format guid.
        Me.cbIIFOutputFormat.SelectedIndex = 0

        ' Apply export settings
        Me.SetSettings()
    End Sub

    Public ReadOnly Property SettingsFile As String
        Get
            Return _settingsFile
        End Get
    End Property

    ''' <summary>
    ''' Each read builds a new ExportSettings from the current one. Read after closing with OK, it
    ''' reflects what GetSettings stored during FormClosing.
    ''' </summary>
    Public ReadOnly Property ExportSettings As ExportSettings
        Get
            Return New ExportSettings(_exportSettings)
        End Get
    End Property

    ' Tab to show as selected
    Public ReadOnly Property TabVisible As Integer
        Get
            Return _tabVisible
        End Get
    End Property

#Region ".c4e settings"

    ''' <summary>
    ''' Returns the Descriptions of the selected entries in list order, or an empty array if none is
    ''' selected. It reflects the check marks only after GetListBoxItems has run. Example: with
    ''' entries A, B and C and only B and C selected, the result is {"B","C"}.
    ''' </summary>
    Private Function GetSelectedItems(items() As CheckedListboxItem) As String()
        Dim l As New List(Of String)
        For Each itm In items
            If itm.Selected Then l.Add(itm.Description)
        Next
        Return l.ToArray()
    End Function

    ''' <summary>
    ''' Names that are not available are ignored, and entries not named are cleared. Example: with
    ''' entries "Set A" and "Set B" and selectedItems {"Set B","Old"}, only "Set B" is checked, and
    ''' "Old" drops out at the next GetSettings. Enumerable.Contains throws on a Nothing array, so
    ''' the stored arrays must be set.
    ''' </summary>
    Private Sub SetSelectedItems(items() As CheckedListboxItem, ByVal selectedItems() As String)
        ' Check items when listed in selectedItems
        For Each itm In items : itm.Selected = selectedItems.Contains(itm.Description) : Next
    End Sub

    ''' <summary>
    ''' Matches without regard to case, so "PNG" and "png" both give the PNG format guid. Any other
    ''' label throws, and the exception leaves GetSettings, and with it saving or closing.
    ''' </summary>
    Private Shared Function imgLabelToGuid(ByVal lbl As String) As Guid
        Select Case lbl.ToLower()
            Case "jpeg" : Return Imaging.ImageFormat.Jpeg.Guid
            Case "emf" : Return Imaging.ImageFormat.Emf.Guid
            Case "bmp" : Return Imaging.ImageFormat.Bmp.Guid
            Case "wmf" : Return Imaging.ImageFormat.Wmf.Guid
            Case "gif" : Return Imaging.ImageFormat.Gif.Guid
            Case "png" : Return Imaging.ImageFormat.Png.Guid
            Case "tiff" : Return Imaging.ImageFormat.Tiff.Guid
            Case Else
                Throw New Exception($"Unsupported image file type: '{lbl}'")
        End Select
    End Function

    ''' <summary>
    ''' The inverse of imgLabelToGuid, always returning a lowercase label. An unknown guid throws.
    ''' During LoadSettings that exception is caught, and the previous settings are put back.
    ''' </summary>
    Private Shared Function imgGuidToLabel(ByVal g As Guid) As String
        Select Case g
            Case Imaging.ImageFormat.Jpeg.Guid : Return "jpeg"
            Case Imaging.ImageFormat.Emf.Guid : Return "emf"
            Case Imaging.ImageFormat.Bmp.Guid : Return "bmp"
            Case Imaging.ImageFormat.Wmf.Guid : Return "wmf"
            Case Imaging.ImageFormat.Gif.Guid : Return "gif"
            Case Imaging.ImageFormat.Png.Guid : Return "png"
            Case Imaging.ImageFormat.Tiff.Guid : Return "tiff"
            Case Else
                Throw New Exception($"Unknown image type guid: '{g.ToString}'")
        End Select
    End Function

    ''' <summary>
    ''' Runs in two stages: first every list box is read into its items' Selected flags, then the
    ''' flags and the other controls are written into _exportSettings.
    ''' </summary>
    Private Sub GetSettings()
        _tabVisible = Exports(Me.clbExports.SelectedIndex).Type

        ' Get the checkboxes from the listboxes
        GetListBoxItems(Me.clbExports, Me.Exports)
        ' ToArray makes a new array but holds the same item objects, so setting Selected through
        ' it updates the entries in the list.
        GetListBoxItems(Me.clbSets, Me.Sets.ToArray)
        GetListBoxItems(Me.clbListmodeChannels, Me.ListmodeChannels.ToArray)
        GetListBoxItems(Me.clbListmodeParameters, Me.ListmodeParameters.ToArray)
        GetListBoxItems(Me.clbListmodeFormat, Me.ListmodeFormats)
        GetListBoxItems(Me.clbStatisticsChannels, Me.StatisticsChannels.ToArray)
        GetListBoxItems(Me.clbStatisticsParameters, Me.StatisticsParameters.ToArray)
        GetListBoxItems(Me.clbStatisticsCalculations, Me.StatisticsCalculations)
        GetListBoxItems(Me.clbStatisticsFormats, Me.StatisticsFormats)

        ' Set the new settings
        With _exportSettings
            ' The same folder is also used for overview images, set below.
            .OutputDirectory = Me.tbOutputDirectory.Text

            .SelectedSets = GetSelectedItems(Me.Sets.ToArray)
            .SelectedListmodeChannels = GetSelectedItems(Me.ListmodeChannels.ToArray)
            .SelectedListmodeParameters = GetSelectedItems(Me.ListmodeParameters.ToArray)
            .SelectedStatisticsChannels = GetSelectedItems(Me.StatisticsChannels.ToArray)
            .SelectedStatisticsParameters = GetSelectedItems(Me.StatisticsParameters.ToArray)

            ' Serial number and configuration date come from the instrument settings on every
            ' call, not from any control.
            .SerialNumber = _cytoSettings.SerialNumber
            .ConfigurationeDate = _cytoSettings.machineConfigurationRelease.ReleaseDate
            .delimiter = _valueSeperator
            .DecimalSeparator = _decimalSeperator

            ' If none of the three buttons is checked, Smoothing keeps its previous value.
            If Me.rbPusleshapesSmoothed.Checked Then
                .Smoothing = ExportSettings.ChannelExportMode.smoothed
            ElseIf Me.rbPulseshapesRaw.Checked Then
                .Smoothing = ExportSettings.ChannelExportMode.rawBytes
            ElseIf Me.rbPulseshapesUnsmoothed.Checked Then
                .Smoothing = ExportSettings.ChannelExportMode.unsmoothed
            End If

            .IIFBackgroundImage = Me.cbIIFBackgroundImage.Checked
            .IIFCropped = Me.cbIIFCropped.Checked
            .IIFCroppedWithScalebar = Me.cbIIFCroppedWithScalebar.Checked
            .IIFUncropped = Me.cbIIFUncropped.Checked
            .IIFUncroppedWithScalebar = Me.cbIIFUncroppedWithScalebar.Checked
            ' Only the zip-file choice is stored. The directory choice is its complement, restored
            ' in SetSettings.
            .IIFZipfile = Me.rbIIFOutputZipfile.Checked
            .IIFImageFormatType = imgLabelToGuid(Me.cbIIFOutputFormat.Text)

            .MeansPerSetPerFile_outputfile = "means_per_set_per_file.csv"

            ' Overview Image settings
            .OverViewImageShowScalebar = Me.cbOverviewImageAddScalebar.Checked
            .OverViewImageShowId = Me.cbOverviewImageAddParticleId.Checked
            .OverViewImageOutputFolder = Me.tbOutputDirectory.Text
            .OverViewImageLimitSize = Me.cbOverviewImageUsePreferredWidth.Checked
            ' CInt rounds a fractional value to the nearest integer, with halves going to the even
            ' one: 800.5 becomes 800.
            .OverViewImageTargetWidth = CInt(Me.nudOverviewImagePreferredWidth.Value)
            .OverviewImageFilenamePrefix = "" ' Not configurable

            ' Stored in OverViewImageExportType
            '    - Jpeg
            '    - Gif
            '    - Bmp
            '    - Emf
            '    - Wmf
            '    - png
            '    - tiff
            .OverViewImageExportType = imgLabelToGuid(Me.cbOverviewImageFormat.Text)

            ' Export settings
            For Each exp In Me.Exports
                Select Case exp.Type
                    Case ExportType.Summary : .Summary = exp.Selected
                    Case ExportType.RawPulseshapes : .RawPulseShapes_csv = exp.Selected
                    Case ExportType.ListmodeParameters : .ListmodeExport = exp.Selected
                    Case ExportType.AuxilarySensorLogs : .SensorLogs = exp.Selected
                    Case ExportType.IIFimages : .IIF = exp.Selected
                    Case ExportType.MeanParameters : .MeansPerSetPerFile = exp.Selected
                    Case ExportType.OverviewImage : .OverViewImageGenerate = exp.Selected
                    Case ExportType.GPSdata : .GpsLog = exp.Selected
                    Case ExportType.CYZfile : .CYZFile = exp.Selected
                End Select
            Next
            ' The exports chosen are the tasks a batch export runs per file.
            .nTasks = Me.Exports.Count(Function(exp) exp.Selected)

            ' Listmode formats
            For Each exp In Me.ListmodeFormats
                Select Case exp.Type
                    Case ExportType.ExportFormatCSV : .ListMode_csv = exp.Selected
                    Case ExportType.ExportFormatFCS : .ListMode_fcs = exp.Selected
                    Case ExportType.ExportFormatMAT : .ListMode_mat = exp.Selected
                End Select
            Next

            ' Statistics formats
            For Each exp In Me.StatisticsFormats
                Select Case exp.Type
                    Case ExportType.ExportFormatCSV : .Statistics_csv = exp.Selected
                    Case ExportType.ExportFormatMAT : .Statistics_mat = exp.Selected
                End Select
            Next

            ' Statistics calculations
            For Each exp In Me.StatisticsCalculations
                Select Case exp.Type
                    Case ExportType.ExportStatisticsMin : .Statistics_min = exp.Selected
                    Case ExportType.ExportStatisticsMax : .Statistics_max = exp.Selected
                    Case ExportType.ExportStatisticsMean : .Statistics_mean = exp.Selected
                    Case ExportType.ExportStatisticsSD : .Statistics_SD = exp.Selected
                End Select
            Next

        End With
    End Sub

    ''' <summary>
    ''' The reverse of GetSettings. Settings first go into the items' Selected flags and the
    ''' individual controls, then the flags become check marks, and last the stored tab is selected.
    ''' Any failure here, such as an unknown image guid, throws to the caller.
    ''' </summary>
    Private Sub SetSettings()
        With _exportSettings

            ' Apply export settings
            For Each exp In Me.Exports
                Select Case exp.Type
                    Case ExportType.Summary : exp.Selected = .Summary
                    Case ExportType.RawPulseshapes : exp.Selected = .RawPulseShapes_csv
                    Case ExportType.ListmodeParameters : exp.Selected = .ListmodeExport
                    Case ExportType.AuxilarySensorLogs : exp.Selected = .SensorLogs
                    Case ExportType.IIFimages : exp.Selected = .IIF
                    Case ExportType.MeanParameters : exp.Selected = .MeansPerSetPerFile
                    Case ExportType.OverviewImage : exp.Selected = .OverViewImageGenerate
                    Case ExportType.GPSdata : exp.Selected = .GpsLog
                    Case ExportType.CYZfile : exp.Selected = .CYZFile
                End Select
            Next

            ' Listmode formats
            For Each exp In Me.ListmodeFormats
                Select Case exp.Type
                    Case ExportType.ExportFormatCSV : exp.Selected = .ListMode_csv
                    Case ExportType.ExportFormatFCS : exp.Selected = .ListMode_fcs
                    Case ExportType.ExportFormatMAT : exp.Selected = .ListMode_mat
                End Select
            Next

            ' Statistics formats
            For Each exp In Me.StatisticsFormats
                Select Case exp.Type
                    Case ExportType.ExportFormatCSV : exp.Selected = .Statistics_csv
                    Case ExportType.ExportFormatMAT : exp.Selected = .Statistics_mat
                End Select
            Next

            ' Statistics calculations
            For Each exp In Me.StatisticsCalculations
                Select Case exp.Type
                    Case ExportType.ExportStatisticsMin : exp.Selected = .Statistics_min
                    Case ExportType.ExportStatisticsMax : exp.Selected = .Statistics_max
                    Case ExportType.ExportStatisticsMean : exp.Selected = .Statistics_mean
                    Case ExportType.ExportStatisticsSD : exp.Selected = .Statistics_SD
                End Select
            Next

            SetSelectedItems(Me.Sets.ToArray, .SelectedSets)
            SetSelectedItems(Me.ListmodeChannels.ToArray, .SelectedListmodeChannels)
            SetSelectedItems(Me.ListmodeParameters.ToArray, .SelectedListmodeParameters)
            SetSelectedItems(Me.StatisticsChannels.ToArray, .SelectedStatisticsChannels)
            SetSelectedItems(Me.StatisticsParameters.ToArray, .SelectedStatisticsParameters)

            ' Any other Smoothing value leaves the radio buttons as they are.
            Select Case .Smoothing
                Case ExportSettings.ChannelExportMode.smoothed
                    Me.rbPusleshapesSmoothed.Checked = True
                Case ExportSettings.ChannelExportMode.rawBytes
                    Me.rbPulseshapesRaw.Checked = True
                Case ExportSettings.ChannelExportMode.unsmoothed
                    Me.rbPulseshapesUnsmoothed.Checked = True
            End Select

            Me.cbIIFBackgroundImage.Checked = .IIFBackgroundImage
            Me.cbIIFCropped.Checked = .IIFCropped
            Me.cbIIFCroppedWithScalebar.Checked = .IIFCroppedWithScalebar
            Me.cbIIFUncropped.Checked = .IIFUncropped
            Me.cbIIFUncroppedWithScalebar.Checked = .IIFUncroppedWithScalebar
            Me.rbIIFOutputZipfile.Checked = .IIFZipfile
            ' Both buttons are set explicitly, so the directory option is checked whenever zip
            ' output is off.
            Me.rbIIFOutputDirectory.Checked = Not .IIFZipfile
            Me.cbIIFOutputFormat.Text = imgGuidToLabel(.IIFImageFormatType)

            ' Overview image settings 
            Me.cbOverviewImageAddScalebar.Checked = .OverViewImageShowScalebar
            Me.cbOverviewImageAddParticleId.Checked = .OverViewImageShowId
            Me.cbOverviewImageUsePreferredWidth.Checked = .OverViewImageLimitSize
            ' A stored width below the control's Minimum, for example 0, is raised to that
            ' Minimum, because NumericUpDown throws for values below it.
            Me.nudOverviewImagePreferredWidth.Value = Math.Max(CDec(.OverViewImageTargetWidth), Me.nudOverviewImagePreferredWidth.Minimum)
            Me.cbOverviewImageFormat.Text = imgGuidToLabel(.OverViewImageExportType)

            ' General Settings
            Me.tbOutputDirectory.Text = .OutputDirectory
        End With

        ' Check marks are set by index from the flags filled above. Each list box must hold at
        ' least as many entries as its array.
        SetListBoxItems(Me.clbExports, Me.Exports)
        SetListBoxItems(Me.clbSets, Me.Sets.ToArray)
        SetListBoxItems(Me.clbListmodeChannels, Me.ListmodeChannels.ToArray)
        SetListBoxItems(Me.clbListmodeParameters, Me.ListmodeParameters.ToArray)
        SetListBoxItems(Me.clbListmodeFormat, Me.ListmodeFormats)
        SetListBoxItems(Me.clbStatisticsChannels, Me.StatisticsChannels.ToArray)
        SetListBoxItems(Me.clbStatisticsParameters, Me.StatisticsParameters.ToArray)
        SetListBoxItems(Me.clbStatisticsCalculations, Me.StatisticsCalculations)
        SetListBoxItems(Me.clbStatisticsFormats, Me.StatisticsFormats)

        ' Changing clbExports.SelectedIndex fires its SelectedIndexChanged handler, which brings
        ' the matching tab page to the front.
        SelectExportSettings(_tabVisible)
    End Sub

    ''' <summary>
    ''' The folder and name of the current settings file take precedence. If that path is empty, or
    ''' FileInfo throws on it, the Settings folder under "My SytoSense" in Documents is used when it
    ''' exists, otherwise Documents itself, with the name exports.c4e.
    ''' </summary>
    Private Sub GetFileDialogDirAndName()
        ' init with current dir of settings (if any)
        If String.IsNullOrEmpty(Me._settingsFile) = False Then
            Try
                Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(Me._settingsFile)
                SettingsFileDirectory = fi.DirectoryName
                SettingsFileName = fi.Name
                Return
            Catch ex As Exception
            End Try
        End If

        ' use default if nothing was set (or current file is invalid)
        Dim MyDocDir As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Dim MySytoSenseSettingDir As String = System.IO.Path.Combine(MyDocDir, "My SytoSense", "Settings")
        If System.IO.Directory.Exists(MySytoSenseSettingDir) Then
            SettingsFileDirectory = MySytoSenseSettingDir
        Else
            SettingsFileDirectory = MyDocDir
        End If

        SettingsFileName = "exports.c4e"
    End Sub

    ''' <summary>
    ''' Opens a save dialog seeded by GetFileDialogDirAndName. GetSettings runs before serializing
    ''' so the file holds the current check marks. The XML is written through FileRenamer's Stream,
    ''' and Done is called only after XmlSerialize returns.
    ''' </summary>
    Private Sub SaveSettings()
        ' File/folder browser init
        Dim dlgSave As New SaveFileDialog

        GetFileDialogDirAndName()

        dlgSave.InitialDirectory = Me.SettingsFileDirectory
        dlgSave.FileName = Me.SettingsFileName
        dlgSave.Filter = "C4E files (*.c4e)|*.c4e|All files (*.*)|*.*"

        If dlgSave.ShowDialog() = DialogResult.OK Then
            _settingsFile = dlgSave.FileName
            Me.tbSettingsfile.Text = _settingsFile

            GetSettings() ' Get current checked items	

            Using b As New FileRenamer(_settingsFile)
                ExportSettings.XmlSerialize(b.Stream, _exportSettings)
                b.Done()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Keeps the current settings and separators before reading. If opening, deserializing or
    ''' applying the file throws (a missing file, bad XML, an unknown image guid), all three are
    ''' restored, reapplied to the controls and the error is shown.
    ''' </summary>
    Private Sub LoadSettings()
        ' File/folder browser init
        Dim dlgOpen As New OpenFileDialog

        GetFileDialogDirAndName()

        dlgOpen.InitialDirectory = Me.SettingsFileDirectory
        dlgOpen.FileName = Me.SettingsFileName
        dlgOpen.Filter = "C4E files (*.c4e)|*.c4e|All files (*.*)|*.*"

        If dlgOpen.ShowDialog() = DialogResult.OK Then
            _settingsFile = dlgOpen.FileName
            Me.tbSettingsfile.Text = _settingsFile

            Dim previousSettings As ExportSettings = _exportSettings
            Dim previousValueSeperator As String = _valueSeperator
            Dim previousDecimalSeperator As String = _decimalSeperator
            Try
                ' FileMode.Open throws when the file does not exist.
                Using stream = New System.IO.FileStream(_settingsFile, IO.FileMode.Open)
                    _exportSettings = ExportSettings.XmlDeSerialize(stream)
                End Using
                ' The separators stored in the loaded file replace those given to the constructor,
                ' so the next GetSettings writes them back.
                _valueSeperator = _exportSettings.delimiter
                _decimalSeperator = _exportSettings.DecimalSeparator

                ' Set as current settings
                SetSettings()
            Catch ex As Exception
                _exportSettings = previousSettings
                _valueSeperator = previousValueSeperator
                _decimalSeperator = previousDecimalSeperator
                SetSettings()
                MessageBox.Show("The settings file could not be loaded: " & ex.Message, "Load settings",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
#End Region

#Region "List of channels"

    ''' <summary>
    ''' Duplicate names are not filtered. When that name is among the selected, SetSelectedItems
    ''' checks every copy.
    ''' </summary>
    Private Sub AddSet(ByVal setDescription As String)
        Me.Sets.Add(
            New CheckedListboxItem() With {.Description = setDescription, .Selected = False})
    End Sub

    ''' <summary>
    ''' Listmode and statistics each get their own item object, so a channel can be selected for one
    ''' and not the other.
    ''' </summary>
    Private Sub AddChannel(ByVal channelDescription As String)
        Me.ListmodeChannels.Add(
            New CheckedListboxItem() With {.Description = channelDescription, .Selected = False})

        Me.StatisticsChannels.Add(
            New CheckedListboxItem() With {.Description = channelDescription, .Selected = False})
    End Sub

    Private Sub AddParameter(ByVal parameterDescription As String)
        Me.ListmodeParameters.Add(
            New CheckedListboxItem() With {.Description = parameterDescription, .Selected = False})

        Me.StatisticsParameters.Add(
            New CheckedListboxItem() With {.Description = parameterDescription, .Selected = False})
    End Sub

    ''' <summary>
    ''' Pairs item i with list box entry i. A list box with fewer entries than items makes
    ''' SetItemChecked throw.
    ''' </summary>
    Private Sub SetListBoxItems(ByVal listbox As CheckedListBox, items() As CheckedListboxItem)
        For i As Integer = 0 To items.Length - 1
            listbox.SetItemChecked(i, items(i).Selected)
        Next
    End Sub

    ''' <summary>
    ''' The same index pairing as SetListBoxItems, in the other direction.
    ''' </summary>
    Private Sub GetListBoxItems(ByVal listbox As CheckedListBox, items() As CheckedListboxItem)
        For i As Integer = 0 To items.Length - 1
            items(i).Selected = listbox.GetItemChecked(i)
        Next
    End Sub

    ' Pre-selects the given settings tab
    Private Sub SelectExportSettings(ByVal exportType As ExportType)
        ' Selects the first export whose Type matches. If none matches, for example a format
        ' value, the selection stays as it is.
        For i As Integer = 0 To Exports.Count - 1
            If exportType = Exports(i).Type Then
                Me.clbExports.SelectedIndex = i
                Return
            End If
        Next
    End Sub
#End Region

    Private Sub dlgDBExportNew_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Settings are gathered on any close that is not a cancel, so OK and Run Interactive both
        ' store the check marks.
        If DialogResult <> Windows.Forms.DialogResult.Cancel Then
            ' Save the checked list box items as settings
            GetSettings()

            With _exportSettings
                ' A listmode export with no format chosen falls back to CSV. Likewise, statistics
                ' per set with no format get CSV below.
                If .ListmodeExport AndAlso
                     Not .ListMode_csv AndAlso Not .ListMode_fcs AndAlso Not .ListMode_mat Then
                    .ListMode_csv = True
                End If

                If .MeansPerSetPerFile AndAlso Not .Statistics_csv AndAlso Not .Statistics_mat Then
                    .Statistics_csv = True
                End If

                ' The check reads the text box directly. The settings gathered above are already
                ' stored, and the result is reset to None instead of OK.
                If Me.tbOutputDirectory.Text = "" Then
                    MessageBox.Show("You did not specify an output directory, please specify one.", "Missing setting",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.DialogResult = DialogResult.None
                End If
            End With
        End If
    End Sub

    Private Sub btnSaveExportSettings_Click(sender As Object, e As EventArgs) Handles btnSaveExportSettings.Click
        SaveSettings()
    End Sub

    Private Sub btnLoadExportSettings_Click(sender As Object, e As EventArgs) Handles btnLoadExportSettings.Click
        LoadSettings()
    End Sub

    ''' <summary>
    ''' The result is set before Close so that FormClosing sees OK and gathers and checks the
    ''' settings.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        Me._runInteractive = False
        Me.Close()
    End Sub

    Private Sub btnRunInteractive_Click(sender As Object, e As EventArgs) Handles btnRunInteractive.Click
        Me.DialogResult = DialogResult.OK
        Me._runInteractive = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the shown tab page in step with the selected export, then gives focus back to the list
    ''' box.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clbExports.SelectedIndexChanged
        Dim lst = CType(sender, CheckedListBox)
        tcExportSettings.SelectedTab = Exports(lst.SelectedIndex).Page
        lst.Select()
    End Sub

    ''' <summary>
    ''' The button's own text holds the toggle state, so the exact label "Select All" decides the
    ''' direction. Only the check marks change; the items' Selected flags follow at the next
    ''' GetSettings.
    ''' </summary>
    Private Sub ToggleAllCheckedListboxItems(listbox As CheckedListBox, toggleButton As Button)
        If toggleButton.Text = "Select All" Then
            For b As Integer = 0 To listbox.Items.Count - 1
                listbox.SetItemChecked(b, True)
            Next
            toggleButton.Text = "Deselect All"
        Else
            For Each i As Integer In listbox.CheckedIndices
                listbox.SetItemChecked(i, False)
            Next
            toggleButton.Text = "Select All"
        End If
    End Sub

    Private Sub btnSelectOutputDirectory_Click(sender As Object, e As EventArgs) Handles btnSelectOutputDirectory.Click
        ' The folder browser opens on the folder currently typed in the output box.
        Dim fd As New FolderBrowserDialog()
        fd.SelectedPath = Me.tbOutputDirectory.Text
        fd.ShowNewFolderButton = True

        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.tbOutputDirectory.Text = fd.SelectedPath
        End If
    End Sub

    Private Sub btnListmodeSetsToggle_Click(sender As Object, e As EventArgs)
        ToggleAllCheckedListboxItems(clbSets, btnListmodeSetsToggle)
    End Sub

    Private Sub btnListmodeChannelsToggle_Click(sender As Object, e As EventArgs) Handles btnListmodeChannelsToggle.Click
        ToggleAllCheckedListboxItems(clbListmodeChannels, btnListmodeChannelsToggle)
    End Sub

    Private Sub btnListmodeParametersToggle_Click(sender As Object, e As EventArgs) Handles btnListmodeParametersToggle.Click
        ToggleAllCheckedListboxItems(clbListmodeParameters, btnListmodeParametersToggle)
    End Sub

    Private Sub btnListmodeOutputToggle_Click(sender As Object, e As EventArgs) Handles btnListmodeToggleOutput.Click
        ToggleAllCheckedListboxItems(clbListmodeFormat, btnListmodeToggleOutput)
    End Sub

    ''' <summary>
    ''' Connected to the sets toggle button's Click event; it toggles every set in clbSets.
    ''' </summary>
    Private Sub btnListmodeSetsToggle_Click_1(sender As Object, e As EventArgs) Handles btnListmodeSetsToggle.Click
        ToggleAllCheckedListboxItems(clbSets, btnListmodeSetsToggle)
    End Sub

    Private Sub btnStatisticsChannelsToggle_Click(sender As Object, e As EventArgs) Handles btnStatisticsChannelsToggle.Click
        ToggleAllCheckedListboxItems(clbStatisticsChannels, btnStatisticsChannelsToggle)
    End Sub

    Private Sub btnStatisticsParametersToggle_Click(sender As Object, e As EventArgs) Handles btnStatisticsParametersToggle.Click
        ToggleAllCheckedListboxItems(clbStatisticsParameters, btnStatisticsParametersToggle)
    End Sub

    Private Sub btnStatisticsCalculationsToggle_Click(sender As Object, e As EventArgs) Handles btnStatisticsCalculationsToggle.Click
        ToggleAllCheckedListboxItems(clbStatisticsCalculations, btnStatisticsCalculationsToggle)
    End Sub

    Private Sub btnStatisticsFormatsToggle_Click(sender As Object, e As EventArgs) Handles btnStatisticsFormatsToggle.Click
        ToggleAllCheckedListboxItems(clbStatisticsFormats, btnStatisticsFormatsToggle)
    End Sub

End Class
End Namespace
