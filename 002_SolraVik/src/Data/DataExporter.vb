' Exports one measurement's data to files. It writes a sensor-log CSV, a text info report and a
' GPS log, then streams every particle through a tree of processors built from the selected sets.
' In that tree, each set gets a chain of export processors. The chain is wrapped in a
' FilterProcessor unless the set is a default-all set, and the chains are joined by a
' SplitProcessor. The whole tree is wrapped in an ExclusiveSetsProcessor when the sets are
' exclusive. The export settings are fixed at construction. Each step bumps a shared counter and
' raises Progress.
Imports System.IO
Imports Utils.UFile
Imports System.Threading

Imports SolraVik.SIF_Reader
Imports SolraVik.Data.SIF_TYPES
Imports SolraVik.MeasurementSettings
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling

Namespace Data
Public Class DataExporter

    ''' <summary>
    ''' Carries no arguments, so each raise only signals that one more step finished.
    ''' </summary>
    Public Delegate Sub ProgressEventHandler()

#Region " Variables"


    Public Event Progress As ProgressEventHandler
    Private _datafile As DataFileWrapper
    ''' <summary>
    ''' Read by every export step; set once by a constructor and never replaced afterwards.
    ''' </summary>
    Private _exportSettings As ExportSettings
    Private Shared ReadOnly _log As log4net.ILog = _
        log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Enum FileFormat
        csv
        mat
        fcs
        xls
    End Enum

    Public Enum ExportMode
        listmode
        pulses
    End Enum

    ''' <summary>
    ''' Progress tick counter, not a true percentage: export adds 3 fixed ticks, about 92 during the
    ''' particle loop and 5 at the end, so one run adds roughly 100. export does not reset it, so
    ''' repeated calls keep counting from the previous total.
    ''' </summary>
    Private nCompletedPercentage As Integer
    Private _lastExportDirPath As String

#End Region

#Region " Constructors"


    ''' <summary>
    ''' Takes the export settings stored with the measurement itself.
    ''' </summary>
    Public Sub New(ByVal datafile As DataFileWrapper)
        _datafile = datafile
        _exportSettings = _datafile.MeasurementSettings.ExportSettings
    End Sub

    ''' <summary>
    ''' Lets the caller supply export settings that are separate from the ones stored in the data
    ''' file.
    ''' </summary>
    Public Sub New(ByVal datafile As DataFileWrapper, ByVal exportSettings As ExportSettings)
        Me._datafile = datafile
        Me._exportSettings = exportSettings
    End Sub
#End Region

#Region " Methods "

    ''' <summary>
    ''' The increment is atomic, but the event is raised synchronously on the calling thread, so
    ''' handlers run inside the export loop and slow it down.
    ''' </summary>
    Private Sub IncCompletedPercentage()
        Interlocked.Increment(nCompletedPercentage)
        RaiseEvent Progress()
    End Sub

    ''' <summary>
    ''' Example: baseName "run1", setName "S", ext ".cyz" gives "run1_" + LegalizeName("S") +
    ''' ".cyz".
    ''' </summary>
    Private Shared Function FormatFileName(ByVal baseName As String, ByVal setName As String, ByVal ext As String) As String
        Return String.Format("{0}_{1}{2}", baseName, LegalizeName(setName, " "c), ext)
    End Function

    ''' <summary>
    ''' Example: ("run1", "S", "Listmode", ".csv") gives "run1_&lt;legalized S&gt;_Listmode.csv".
    ''' Callers may pass "" as ext to get a name with no extension.
    ''' </summary>
    Private Shared Function FormatFileName(ByVal baseName As String, ByVal setName As String, ByVal expProcess As String, ByVal ext As String) As String
        Return String.Format("{0}_{1}_{2}{3}", baseName, LegalizeName(setName, " "c), expProcess, ext)
    End Function

    ''' <summary>
    ''' expMode is appended with no separator because ExportModeString supplies its own leading
    ''' underscore. "_Unfiltered" gives "run1_&lt;S&gt;_Pulses_Unfiltered.csv"; the smoothed mode
    ''' ("") gives "run1_&lt;S&gt;_Pulses.csv".
    ''' </summary>
    Private Shared Function FormatFileName(ByVal baseName As String, ByVal setName As String, ByVal expProcess As String, ByVal expMode As String, ByVal ext As String) As String
        Return String.Format("{0}_{1}_{2}{3}{4}", baseName, LegalizeName(setName, " "c), expProcess, expMode, ext)
    End Function


#Region " Mesgrupperte data . export "
    ''' <summary>
    ''' cyzFileName only supplies the base name for the sensor, info and GPS files. The particle
    ''' exports use dfw and Sets, while the fixed exports read _datafile. meansPerSetCsvExp is
    ''' shared by all sets; it is neither created nor disposed here.
    ''' </summary>
    Public Sub [export](ByVal meansPerSetCsvExp As CSV_Writer, ByVal cancelToken As CancellationToken, ByVal cyzFileName As String, ByVal dfw As DataFileWrapper, ByVal Sets As Analysis.SetsList)
        ' Builds a format template where {0} is the suffix and {1} the extension. For example,
        ' "meas1.cyz" with output dir "out" gives "out\meas1_{0}.{1}", and then
        ' "out\meas1_AuxSensors.csv".
        Dim basePath As String = IO.Path.Combine(_exportSettings.OutputDirectory, IO.Path.GetFileNameWithoutExtension(cyzFileName) + "_{0}.{1}")

        ' Cancellation is checked before each fixed step. The tick after it happens whether the
        ' step ran or not, so progress advances the same way for any combination of settings.
        If _exportSettings.SensorLogs And Not cancelToken.IsCancellationRequested Then
            exportSensorLogs(String.Format(basePath, "AuxSensors", "csv"))
        End If
        Me.IncCompletedPercentage()

        If _exportSettings.Summary And Not cancelToken.IsCancellationRequested Then
            ' Append is False, so an existing info file is overwritten.
            My.Computer.FileSystem.WriteAllText(String.Format(basePath, "Info", "txt"), CreateReport(), False)
        End If
        Me.IncCompletedPercentage()

        If _exportSettings.GpsLog And (Not cancelToken.IsCancellationRequested) Then
            ExportGpsLog(_datafile, String.Format(basePath, "GPS", "log"))
        End If
        Me.IncCompletedPercentage()


        ' The particle pass is skipped entirely when no per-particle output is enabled, which
        ' avoids reading every particle for nothing.
        If HaveParticleRelatedExports() Then
            ' Set up export settings/filters etc.
            Dim processors As IParticleProcessor = CreateParticleProcessors(meansPerSetCsvExp, dfw, Sets)
            Dim setParameterMask As Boolean() = CreateSetParameterMask()

            ' With 920 smart-triggered particles this is 10, giving 92 ticks over the loop. Below
            ' 92 particles it is 0, so the test nCounter >= 0 is true every time and each particle
            ' ticks.
            Dim notifyFrequency As Integer = (dfw.MeasurementInfo.NumberofParticles_smartTriggered \ 92)
            Dim nCounter As Integer = 0

            ' Process each particle
            ' Loop through one by one
            Dim oPartProvider As IParticleProvider = ParticleProvider.Create(dfw)
            Dim oPart As Particle = Nothing
            ' Pulls particles one at a time until the provider reports none are left.
            While oPartProvider.GetNext(oPart)
                processors.ProcessParticle(oPart)
                nCounter += 1
                If (nCounter >= notifyFrequency) Then
                    nCounter = 0

                    IncCompletedPercentage()
                End If

                ' Cancellation is checked after each particle and only leaves the loop. Finish
                ' below still runs, so writers that were opened are closed on a partial run.
                If (cancelToken.IsCancellationRequested) Then
                    Exit While
                End If
            End While

            ' Clean up state of particle processors
            processors.Finish()

            ' Five closing ticks bring the run total to about 100 (3 fixed + ~92 in the loop + 5).
            IncCompletedPercentage()
            IncCompletedPercentage()
            IncCompletedPercentage()
            IncCompletedPercentage()
            IncCompletedPercentage()
        End If
    End Sub

    ''' <summary>
    ''' OrElse short-circuits at the first enabled flag. ListmodeExport is not tested here; only the
    ''' individual list-mode format flags are.
    ''' </summary>
    Private Function HaveParticleRelatedExports() As Boolean
        With _exportSettings
            Return (.ListMode_csv OrElse .ListMode_fcs OrElse .ListMode_mat OrElse _
                    .AdditionalListMode_csv OrElse .MeansPerSetPerFile OrElse .RawPulseShapes_csv OrElse _
                    .RawPulseShapes_mat OrElse .CYZFile OrElse .OverViewImageGenerate OrElse .IIF)
        End With
    End Function

    ''' <summary>
    ''' Initiates export of data
    ''' </summary>
    ''' <remarks></remarks>
    Private Function CreateParticleProcessors(ByVal meansPerSetCsvExp As CSV_Writer, ByVal dfw As DataFileWrapper, ByVal sets As Analysis.SetsList) As IParticleProcessor
        ' Collects one processor per selected set before they are combined.
        Dim tmp As New List(Of IParticleProcessor)

        ' Loop through all sets
        'behøves en loop for sets og en inner loop som kigger igennem alle partikler for hvert set
        Dim setCopy As New Analysis.SetsList()
        ' Filters and the exclusive-sets wrapper get clones rather than the caller's CytoSet
        ' objects.
        For Each cset As Analysis.CytoSet In sets
            setCopy.Add(cset.Clone())
        Next

        ' If SelectedSets is empty, tmp stays empty and the result is a SplitProcessor over an
        ' empty list.
        For Each setName As String In _exportSettings.SelectedSets
            Dim setProcessor As IParticleProcessor = CreateSetProcessor(meansPerSetCsvExp, dfw, setName)
            Dim filterSet As Analysis.CytoSet = setCopy.FindSetByName(setName)

            ' An unknown set name aborts the particle export before any particle is read. The
            ' info, sensor and GPS files have already been written by then.
            If (filterSet Is Nothing) Then
                Throw New Exception(String.Format("No definition found for set '{0}'", setName))
            End If

            ' A default-all set passes every particle, so no filter is wrapped around it.
            If (filterSet.Type = Analysis.cytoSetType.DefaultAll) Then
                tmp.Add(setProcessor)
            Else
                tmp.Add(New FilterProcessor(filterSet, setProcessor))
            End If
        Next

        ' A single set's processor is used directly instead of being wrapped in a one-item split.
        Dim allDefaultsProcessor As IParticleProcessor = If(tmp.Count = 1, tmp(0), New SplitProcessor(tmp))

        ' The ExclusiveSets flag is read from the caller's list, but the wrapper receives the
        ' cloned sets.
        If (sets.ExclusiveSets) Then
            Return New ExclusiveSetsProcessor(setCopy, allDefaultsProcessor)
        Else
            Return allDefaultsProcessor
        End If
    End Function

    ''' <summary>
    ''' Builds one set's processor chain. The enabled export kinds are added in a fixed order:
    ''' overview image, images, CYZ, statistics, list mode, pulses.
    ''' </summary>
    Private Function CreateSetProcessor(ByVal meansPerSetCsvExp As CSV_Writer, ByVal dfw As DataFileWrapper, ByVal setName As String) As IParticleProcessor
        Dim listModeMask As Boolean(,) = CreateListmodeTable(_exportSettings, dfw.CytoSettings)

        ' Array of export processors to perform for the
        Dim setExpProcessors As New List(Of IParticleProcessor)()

        ' Output directory and various file names
        Dim pathName As String = _exportSettings.OutputDirectory
        ' The per-set base name comes from the raw data file path, not from export's cyzFileName,
        ' so these names can differ from the info/GPS file names.
        Dim basePath As String = IO.Path.GetFileNameWithoutExtension(dfw.rawDataFile.path)
        Dim datafileName As String = Path.GetFileName(dfw.rawDataFile.path)

        ' Overview image
        If (_exportSettings.OverViewImageGenerate) Then
            ' A target width of -1 is passed when the size limit is off. The name has no extension
            ' because "" is given as ext.
            setExpProcessors.Add(New GenerateOverviewImage(_exportSettings.OutputDirectory, FormatFileName(basePath, setName, "Overview", ""),
                                                           _exportSettings.OverViewImageExportType, _exportSettings.OverViewImageShowScalebar, _exportSettings.OverViewImageShowId, If(_exportSettings.OverViewImageLimitSize, _exportSettings.OverViewImageTargetWidth, -1),
                                                           dfw.rawDataFile.path, dfw.MeasurementInfo.MeasurementStart))
        End If

        If _exportSettings.IIF Then
            With _exportSettings
                setExpProcessors.Add(New IIFProcessor(dfw, setName, .IIFImageFormatType, _exportSettings.OutputDirectory,
                    FormatFileName(basePath, setName, "Images", ""),
                    .IIFZipfile, .IIFCropped, .IIFCroppedWithScalebar, .IIFUncropped, .IIFUncroppedWithScalebar, .IIFBackgroundImage))
            End With
        End If

        ' CYZ-file
        If _exportSettings.CYZFile Then
            Dim cyz_FileName As String = FormatFileName(basePath, setName, ".cyz")
            ' The segmented flag of the raw file's measurement settings selects which CYZ writer
            ' is used.
            If dfw.rawDataFile.MeasurementSettings.SegmentedDatafile Then
                setExpProcessors.Add(New WriteSegmentedCyzFile(Path.Combine(pathName, cyz_FileName), dfw, setName))
            Else
                setExpProcessors.Add(New WriteNonSegmentedCyzFile(Path.Combine(pathName, cyz_FileName), dfw, setName))
            End If
        End If

        ' Means per set
        If _exportSettings.MeansPerSetPerFile Then
            With _exportSettings
                ' Builds a separate mask from the statistics channel/parameter selection. It uses
                ' the overload that treats an empty selection as "all".
                Dim statisticsListMask As Boolean(,) = CreateListmodeTable(dfw.CytoSettings, .SelectedStatisticsChannels, .SelectedStatisticsParameters)

                ' All sets write to the one shared means writer, so their rows land in a single
                ' file.
                setExpProcessors.Add(New SetStatistics(meansPerSetCsvExp, dfw.CytoSettings, datafileName, setName, .Statistics_min, .Statistics_max, .Statistics_mean, .Statistics_SD, statisticsListMask, dfw.MeasurementInfo.NumberofParticles_smartTriggered, dfw.Concentration))
            End With
        End If

        ' Normal exports
        If _exportSettings.ListmodeExport Then
            ' Array of export writers to write the exported particles to
            Dim exportWriters As List(Of IDataWriter) = New List(Of IDataWriter)

            If (_exportSettings.ListMode_csv) Then
                exportWriters.Add(New CSV_Writer(Path.Combine(pathName, FormatFileName(basePath, setName, "Listmode", ".csv")), _exportSettings.delimiter, _exportSettings.DecimalSeparator, False))
            End If
            If (_exportSettings.ListMode_mat) Then
                exportWriters.Add(New MAT_Writer(Path.Combine(pathName, FormatFileName(basePath, setName, "Listmode", ".mat"))))
            End If
            If (_exportSettings.ListMode_fcs) Then
                exportWriters.Add(New FCS_Writer(datafileName, Path.Combine(pathName, FormatFileName(basePath, setName, "Listmode", ".fcs")), _datafile))
            End If

            ' Several formats are fanned out through one MultiWriter. If ListmodeExport is on but
            ' no format flag is set, a MultiWriter over an empty list is used.
            Dim exportWriter As IDataWriter = If(exportWriters.Count = 1, exportWriters(0), New MultiWriter(exportWriters))
            setExpProcessors.Add(New ListmodeExporter(dfw, _exportSettings.TimeExportMode, exportWriter, listModeMask))
        End If

        ' Pulsed exporting
        If (_exportSettings.RawPulseShapes_csv OrElse _exportSettings.RawPulseShapes_mat) Then
            ' Suffix for pulse file names, e.g. "_Bytes" for raw bytes.
            Dim pulseMode As String = SolraVik.Data.DataExporter.ExportModeString(_exportSettings.Smoothing)

            Dim exportWriters As List(Of IDataWriter) = New List(Of IDataWriter)
            If (_exportSettings.RawPulseShapes_csv) Then
                exportWriters.Add(New CSV_Writer(Path.Combine(pathName, FormatFileName(basePath, setName, "Pulses", pulseMode, ".csv")), _exportSettings.delimiter, _exportSettings.DecimalSeparator, False))
            End If
            If (_exportSettings.RawPulseShapes_mat) Then
                exportWriters.Add(New MAT_Writer(Path.Combine(pathName, FormatFileName(basePath, setName, "Pulses", pulseMode, ".mat"))))
            End If

            ' Same single-or-multi writer choice as for list mode.
            Dim exportWriter As IDataWriter = If(exportWriters.Count = 1, exportWriters(0), New MultiWriter(exportWriters))
            setExpProcessors.Add(New PulseShapes(exportWriter, dfw.CytoSettings.ChannelList, _exportSettings.Smoothing))
        End If

        ' A lone processor is returned as is. Zero processors, which is possible when
        ' ListmodeExport is off but only a list-mode format flag is set, still yields an empty
        ' SplitProcessor.
        If (setExpProcessors.Count = 1) Then
            Return setExpProcessors(0)
        Else
            Return New SplitProcessor(setExpProcessors)
        End If
    End Function


    ''' <summary>
    ''' Maps the channel export mode to a file-name suffix. Smoothed gets no suffix; any mode not
    ''' listed throws.
    ''' </summary>
    Public Shared Function ExportModeString(ByVal expMode As ExportSettings.ChannelExportMode) As String
        Select Case expMode
            Case ExportSettings.ChannelExportMode.smoothed
                Return ""
            Case ExportSettings.ChannelExportMode.unsmoothed
                Return "_Unfiltered"
            Case ExportSettings.ChannelExportMode.rawBytes
                Return "_Bytes"
            Case Else
                Throw New Exception(String.Format("Unsupported channel export mode:'{0}'", expMode))
        End Select
    End Function

    ''' <summary>
    ''' Linear search with exact, case-sensitive name comparison. It returns a clone of the first
    ''' match and throws when nothing matches.
    ''' </summary>
    Private Shared Function GetNamedSetClone(ByVal name As String, ByVal sets As Analysis.SetsList) As Analysis.CytoSet
        For Each cset As Analysis.CytoSet In sets
            If (cset.Name = name) Then
                Return cset.Clone()
            End If
        Next
        Throw New Exception(String.Format("No definition found for set '{0}'", name))
    End Function
#End Region

    ''' <summary>
    ''' Micro sign used in the report's unit labels (µL).
    ''' </summary>
    Public Const mu As String = "μ"

#Region " Export to CSV "
    ''' <summary>
    ''' Creates a table of boolean variables that defines which parameters on which channels that
    ''' should be exported. Note that the exported columns allways are created even though they
    ''' are not exported - this is to prevent error due to wrongfully calculation
    ''' </summary>
    ''' <param name="selectedChannels">List of selected channels</param>
    ''' <param name="selectedParameters">List of selected parameters</param>
    ''' <param name="settings">Equipment settings - defines what channels exists</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateListmodeTable(ByVal settings As SolraVikSetting, ByVal selectedChannels As String(), ByVal selectedParameters As String()) As Boolean(,)
        'Create empty table (parameters x channels)
        Dim listmodeTable(ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1, settings.ChannelList.Count - 1) As Boolean

        'If there is none selected everything should be set to true
        If selectedChannels IsNot Nothing AndAlso selectedChannels.Count > 0 AndAlso
            selectedParameters IsNot Nothing AndAlso selectedParameters.Count > 0 Then
            'Export specific values
            For paramID As Integer = 0 To ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1
                ' Rows index ParticleHandling's ParameterNames and columns index ChannelList. For
                ' example, with channels A,B, parameters P,Q, selected channels {A} and parameters
                ' {P,Q}, only column A is True. Channels match on Description by exact string
                ' comparison.
                For channelID As Integer = 0 To settings.ChannelList.Count - 1
                    If selectedChannels.Contains(settings.ChannelList.Item(channelID).Description) AndAlso
                        selectedParameters.Contains(ParticleHandling.Channel.ChannelData.ParameterNames(paramID)) Then
                        listmodeTable(paramID, channelID) = True
                    Else
                        listmodeTable(paramID, channelID) = False
                    End If
                Next
            Next
        Else
            'Export all values
            For paramID As Integer = 0 To ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1
                ' Reached when either selection is null or empty. Choosing channels but no
                ' parameters therefore exports everything.
                For channelID As Integer = 0 To settings.ChannelList.Count - 1
                    listmodeTable(paramID, channelID) = True
                Next
            Next
        End If

        Return listmodeTable

    End Function

    ''' <summary>
    ''' Same table layout and rules as the overload above, but it reads the list-mode channel and
    ''' parameter selections from the export settings.
    ''' </summary>
    Shared Function CreateListmodeTable(ByVal expSettings As ExportSettings, ByVal cs As SolraVikSetting) As Boolean(,)
        'Create empty table (parameters x channels)
        Dim listmodeTable(ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1, cs.ChannelList.Count - 1) As Boolean

        ' Like the overload that takes channel and parameter arrays, a null or empty selection
        ' here marks every cell for export.
        If expSettings.SelectedListmodeChannels IsNot Nothing AndAlso expSettings.SelectedListmodeChannels.Count > 0 AndAlso
             expSettings.SelectedListmodeParameters IsNot Nothing AndAlso expSettings.SelectedListmodeParameters.Count > 0 Then

            For paramID As Integer = 0 To ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1
                For channelID As Integer = 0 To cs.ChannelList.Count - 1
                    If expSettings.SelectedListmodeChannels.Contains(cs.ChannelList.Item(channelID).Description) AndAlso
                        expSettings.SelectedListmodeParameters.Contains(ParticleHandling.Channel.ChannelData.ParameterNames(paramID)) Then
                        listmodeTable(paramID, channelID) = True
                    Else
                        listmodeTable(paramID, channelID) = False
                    End If
                Next
            Next
        Else
            'Export all values
            For paramID As Integer = 0 To ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1
                For channelID As Integer = 0 To cs.ChannelList.Count - 1
                    listmodeTable(paramID, channelID) = True
                Next
            Next
        End If
        Return listmodeTable
    End Function
#End Region


    ''' <summary>
    ''' Create a table with the channels that should be exported
    ''' </summary>
    ''' <returns></returns>
    Private Function CreateSetParameterMask() As Boolean()
        ' Make -------------------------------------------------------------------------------------
        Dim parameterMask(ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1) As Boolean

        ' Both selections must be non-empty, even though only the parameters are used. With
        ' parameters chosen but no channels, every parameter is marked.
        If Not _exportSettings.SelectedListmodeChannels Is Nothing AndAlso _exportSettings.SelectedListmodeChannels.Count > 0 AndAlso
           Not _exportSettings.SelectedListmodeParameters Is Nothing AndAlso _exportSettings.SelectedListmodeParameters.Count > 0 Then
            For Each paramName As String In _exportSettings.SelectedListmodeParameters
                ' Each selected parameter name is converted to its index by getParameterFromName;
                ' parameters not named stay False.
                parameterMask(ParticleHandling.Channel.ChannelData.getParameterFromName(paramName)) = True
            Next
        Else
            For i As Integer = 0 To ParticleHandling.Channel.ChannelData.ParameterNames.Length - 1
                parameterMask(i) = True
            Next
        End If

        Return parameterMask
    End Function

#Region "Export GPS Log"

    ''' <summary>
    ''' Writes nothing, not even an empty file, unless GPS is enabled in the instrument settings and
    ''' GPS data exists. export still counts the step.
    ''' </summary>
    Private Sub ExportGpsLog(ByVal dfw As DataFileWrapper, ByVal filename As String)

        If dfw.CytoSettings.GpsEnabled Then
            If Not dfw.MeasurementInfo.GPSData Is Nothing Then
                ' StreamWriter overwrites any existing file. Using closes it even if a write
                ' throws.
                Using gpslogfile As New StreamWriter(filename)
                    For Each gpsCoordinate As GPS.GPSCoordinate In dfw.MeasurementInfo.GPSData

                        ' Each coordinate's RawString is written on its own line with "$"
                        ' prepended.
                        gpslogfile.WriteLine("$" & gpsCoordinate.RawString)

                    Next
                End Using
            Else
                'Ingen Gps data
            End If

        End If

    End Sub

#End Region

#Region " Export sensor logs "
    ''' <summary>
    ''' String containing path of last export directory, so GUI can offer to show it in explorer
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property LastExportDirPath() As String
        Get
            Return _lastExportDirPath
        End Get
    End Property

    ''' <summary>
    ''' Collects every public field of the sensorLogs object by reflection. Each field must hold a
    ''' DataPointList or Nothing; CType throws on any other type.
    ''' </summary>
    Public Sub exportSensorLogs(ByVal filename As String)
        Dim table As New DataTable("Sensor logs")
        Dim dataPointList As DataPointList

        ' Get all auxillary measured data points
        For Each field As System.Reflection.FieldInfo In _
            _datafile.MeasurementInfo.sensorLogs.GetType.GetFields
            dataPointList = CType(field.GetValue(_datafile.MeasurementInfo.sensorLogs), DataPointList)
            If Not (dataPointList Is Nothing) Then
                Dim name As String = field.Name
                ' The first non-null list's table replaces the empty starting table. Later tables
                ' are merged in, which adds any new columns and keeps existing values
                ' (preserveChanges False).
                If (table.Columns.Count = 0) Then
                    table = dataPointList.getTable()
                Else
                    ' Add this table to the existing table
                    table.Merge(dataPointList.getTable(), False)
                End If
            End If
        Next

        ' If every field was Nothing, the table has no columns and the CSV gets an empty header
        ' and no rows.
        writeToCSV(table, filename)
    End Sub

    ''' <summary>
    ''' Writes headers from each column's Caption, then one CSV row per DataRow in column order. The
    ''' file is overwritten because the append flag is False.
    ''' </summary>
    Private Sub writeToCSV(ByVal data As DataTable, ByVal filename As String)

        Using csv As New CSV_Writer(filename, _exportSettings.delimiter, _exportSettings.DecimalSeparator, False)
            For Each dataColumn As DataColumn In data.Columns
                csv.AddColumn(dataColumn.Caption, DataWriterColumnType.NormalValue)
            Next
            csv.WriteHeaders()

            For Each row As DataRow In data.Rows
                For Each value As Object In row.ItemArray
                    ' Single and Double go to their typed AddValue overloads; anything else,
                    ' including DBNull, goes through the generic overload.
                    If TypeOf (value) Is Single Then

                        'Single value
                        csv.AddValue(CType(value, Single))

                    ElseIf TypeOf (value) Is Double Then

                        'Double value
                        csv.AddValue(CType(value, Double))

                    Else
                        'Other datatypes
                        csv.AddValue(Of Object)(value)

                    End If
                Next
                ' Emits the values collected for this row as one line.
                csv.WriteValues()
            Next
        End Using

    End Sub

#End Region

#Region " Create Report"

    ''' <summary>
    ''' Builds the plain-text info report line by line. It has a side effect: a missing pump
    ''' calibration is created on the shared CytoSettings object and stays there after the report.
    ''' </summary>
    Private Function CreateReport() As String
        Dim report As String = ""
        Dim rawDatafile As DataFile = _datafile.rawDataFile

        ' Ensure that the sample pump speed ratio is valid (otherwise the report will show that the flow speed is 0)
        If Object.Equals(Nothing, _datafile.CytoSettings.samplePumpCalibration) Then
            _datafile.CytoSettings.samplePumpCalibration = New Calibration.SamplePump.SamplePumpCalibrationData(_datafile.CytoSettings.sampleSpeedRatio)
        End If

        ' Rounded to two decimals, e.g. 12.3456 becomes 12.35.
        Dim triggerLevel_mV As Single = CSng(Math.Round(_datafile.MeasurementSettings.getTriggerLevel1mV(_datafile.CytoSettings), 2))
        report += "Trigger level (mV): " & triggerLevel_mV & vbNewLine


        'Check if Smart triggering is enabled during measurement
        If rawDatafile.MeasurementSettings.SmartTriggeringEnabled Then
            report += "Smart Triggered!" & vbNewLine
            'check presort settings
            If Not Object.Equals(Nothing, rawDatafile.MeasurementSettings.PreSiftSettings) Then
                For Each setting As PreSiftSetting In rawDatafile.MeasurementSettings.PreSiftSettings
                    report += vbTab & setting.ToString & vbNewLine
                Next
            End If
            'check smart trigger settings
            If Not Object.Equals(Nothing, rawDatafile.MeasurementSettings.SmartTriggerSettings) Then
                For Each st_setting As SmartTriggerSettings In rawDatafile.MeasurementSettings.SmartTriggerSettings
                    report += vbTab & st_setting.ToString & vbNewLine
                Next
            End If
        End If

        ' Block size is read from _datafile's settings, while the timeout comes from the raw
        ' file's settings.
        report += "CytoUSB Block size: " & _datafile.MeasurementSettings.BlockSize_str & " (maxTimeOut: " & rawDatafile.MeasurementSettings. _
            MaxTimeOut & "s )" & vbNewLine
        report += vbNewLine

        report += "Instrument: " & _datafile.CytoSettings.name & vbNewLine
        report += "Beam width: " & _datafile.CytoSettings.LaserBeamWidth & vbNewLine
        report += "Core speed: " & _datafile.CytoSettings.SampleCorespeed & vbNewLine

        report += "User Comments: " & _datafile.MeasurementSettings.UserRemarks & vbNewLine
        report += vbNewLine

        report += "Measurement date: " & rawDatafile.MeasurementInfo.MeasurementStart.ToString & vbNewLine

        report += "Measurement duration: " & rawDatafile.MeasurementInfo.ActualMeasureTime & vbNewLine
        report += GpsInfoString()

        report += "Flow rate (" & mu & "L/sec): " & rawDatafile.MeasurementSettings.SamplePompSpeed & vbNewLine

        Dim triggerchannelstr As String = ""
        If rawDatafile.MeasurementSettings.SelectableHighLowChannelsOnHighArray IsNot Nothing Then
            For i As Integer = 0 To rawDatafile.MeasurementSettings.SelectableHighLowChannelsOnHighArray.Length - 1
                If rawDatafile.MeasurementSettings.SelectableHighLowChannelsOnHighArray(i) = True Then
                    triggerchannelstr += _datafile.CytoSettings.channels(i).name
                End If
            Next
        End If

        ' Tray info is added only if the instrument has a PIC with CytoSelector and the
        ' measurement used it. Example: tray ID 2 with enabled IDs {0,2,5} prints "tray: 3 - name
        ' (2 of 3)". A tray ID missing from the enabled list prints -1 as its position.
        If Not Object.Equals(_datafile.CytoSettings.PIC, Nothing) AndAlso _datafile.CytoSettings.PIC.CytoSelector AndAlso rawDatafile.MeasurementSettings.CytoSelector Then
            ' Get some information on which tray was used (1..6)
            Dim usedTrayID As Integer = rawDatafile.MeasurementSettings.CytoSelectorTrayID
            Dim usedTrayName As String = _datafile.CytoSettings.PIC.CytoSelectorSettings.Trays(usedTrayID).Name
            Dim nTotalTraysUsed As Integer = rawDatafile.MeasurementSettings.CytoSelectorEnabledTraysIDs.Count
            Dim currentTrayIdx As Integer = -1
            For traysIdx As Integer = 0 To nTotalTraysUsed - 1
                If rawDatafile.MeasurementSettings.CytoSelectorEnabledTraysIDs(traysIdx) = usedTrayID Then
                    currentTrayIdx = traysIdx + 1
                    Exit For
                End If
            Next

            report += String.Format("Cytoselector tray: {0} - {1} ({2} of {3}){4}", _
                                    usedTrayID + 1, usedTrayName, currentTrayIdx, nTotalTraysUsed, vbNewLine)
        End If

        report += vbNewLine
        Dim nChnAvailable As Integer = 0
        ' One line per channel. Only the trigger lookup is guarded: a TriggerChannelArray shorter
        ' than the channel list gives "No info", while short LowCheck or PMTlevels arrays would
        ' throw out of the report.
        For i As Integer = 0 To _datafile.CytoSettings.channels.Count() - 1
            report += "Channel " & i + 1 & ": " & _datafile.CytoSettings.channels(i).name
            Try
                'Is this channel triggered?
                If rawDatafile.MeasurementSettings.TriggerChannelArray(i) = True Then
                    report += "  - TRIGGER" & vbNewLine
                Else
                    report += vbNewLine
                End If
            Catch ex As IndexOutOfRangeException
                ' Missing trigger info - do not halt program...
                report += "  - Triggered? : No info" & vbNewLine
            End Try
            'Low sensitivity?
            If _datafile.CytoSettings.channels(i).hasLowCheck Then
                report += "  - Low sensitivity? : " & rawDatafile.MeasurementSettings.LowCheck(_datafile.CytoSettings.channels(i).lowcheckID) & vbNewLine
            End If
            'PIC control?
            'looking if channel is available (shown) to user, PMT level is available from list of level on channel and if it is actually moved from setting
            If _datafile.CytoSettings.hasaPIC Then
                ' A sensitivity level is reported only when the PIC controls PMT levels and the
                ' channel is both visible and has a PMT level.
                If _datafile.CytoSettings.PIC.I2CPMTLevelControl AndAlso _datafile.CytoSettings.channels(i).visible AndAlso _datafile.CytoSettings.channels(i).hasI2CPMTLevel Then
                    report += "  - sensitivity level: " & rawDatafile.MeasurementSettings.PMTlevels(_datafile.CytoSettings.channels(i).PMTLevel_id) & vbNewLine
                    nChnAvailable += 1
                End If
            End If

        Next

        ' Builds a comma list; Substring(2) removes the leading ", ", so channels A and C give "A,
        ' C".
        Dim triggerchannels As String = ""
        ' What channels were used as triggers?
        For i As Integer = 0 To rawDatafile.MeasurementSettings.TriggerChannelArray.Length - 1
            If rawDatafile.MeasurementSettings.TriggerChannelArray(i) = True Then
                triggerchannels += ", " & _datafile.CytoSettings.channels(i).name
            End If
        Next
        If triggerchannels <> "" Then
            triggerchannels = triggerchannels.Substring(2)
        End If

        report += vbNewLine

        ' Saved and smart-triggered counts are reported separately; concentration and volume come
        ' from the wrapper's computed values.
        report += "Total number of particles: " & _datafile.MeasurementInfo.NumberofSavedParticles & vbNewLine
        report += "Smart triggered number of particles: " & _datafile.MeasurementInfo.NumberofParticles_smartTriggered & vbNewLine
        report += "Concentration (part/" & mu & "L): " & _datafile.ActualConcentration & vbNewLine
        report += "Volume (" & mu & "L): " & _datafile.analyzedVolume & vbNewLine

        Return report
    End Function

    ''' <summary>
    ''' Returns two position lines, or "" when GPS is disabled. Start is the first GPGGA entry and
    ''' end is the last. If there are no GPGGA entries both positions are blank; with one entry they
    ''' are identical. Null or empty data prints dashes.
    ''' </summary>
    Private Function GpsInfoString() As String
        If _datafile.CytoSettings.enableGPS Then
            If _datafile.MeasurementInfo.GPSData Is Nothing OrElse _datafile.MeasurementInfo.GPSData.Count = 0 Then
                Return String.Format("Start Position: -- {0}End Position  : --{0}", vbNewLine)
            Else
                Dim gpsdata As List(Of GPS.GPSCoordinate) = _datafile.MeasurementInfo.GPSData
                Dim start_str As String = ""
                Dim stop_str As String = ""

                ' First valid is start
                For i As Integer = 0 To gpsdata.Count - 1
                    If gpsdata(i).isGPGGA Then
                        start_str = gpsdata(i).Latitude_string & "  " & gpsdata(i).Longitude_string
                        Exit For
                    End If
                Next

                ' Last valid is stop
                For i As Integer = (gpsdata.Count - 1) To 0 Step -1
                    If gpsdata(i).isGPGGA Then
                        stop_str = gpsdata(i).Latitude_string & "  " & gpsdata(i).Longitude_string
                        Exit For
                    End If
                Next

                ' {0} is the line break and {1}/{2} are the positions. The extra spaces after "End
                ' Position" line the colons up.
                Return String.Format("Start Position: {1}{0}End Position  : {2}{0}", vbNewLine, start_str, stop_str)
            End If
        Else
            Return ""
        End If

    End Function

#End Region

    ''' <summary>
    ''' Create a new CSV_Writer object for exporting the mean-values per set if the properties set
    ''' specifies /that this export should happen. Otherwise null will be returned.
    ''' </summary>
    ''' <param name="expSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateMeanValuesPersetCsvExporter(ByVal expSettings As ExportSettings) As CSV_Writer
        ' Returns Nothing when per-set means are off. CreateSetProcessor only uses this writer
        ' when the same flag is on. Otherwise it opens the statistics file, appending when
        ' AppendStatisticsFile is set so repeated exports add rows to one file.
        With expSettings
            If Not .MeansPerSetPerFile Then
                Return Nothing
            End If

            Return New CSV_Writer(Path.Combine(.OutputDirectory, .MeansPerSetPerFile_outputfile),
                                  .delimiter, .DecimalSeparator, .AppendStatisticsFile)
        End With
    End Function


#End Region

End Class
End Namespace
