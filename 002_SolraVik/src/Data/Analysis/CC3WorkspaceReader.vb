' Builds a Workspace of sets, dot plots and gates for one data file from a workspace stored as
' DataSet tables, read either from an XML file or from the data file's own parameters. Both
' constructors hand the DataSet to loadWorkspaceFromDataSet, which sorts tables by substrings in
' their names: device tables give the sets, and "type " tables give dot plots and the plot codes.
' Other tables give the exclusive flag, a virtual channel that is only logged, and a version.
' After all tables are read, a second pass looks up a "<plotcode>,<setname>" table for each
' gate-based set and turns its rows into a gate. retrieveAxes turns a plot code into two axes,
' either from a fixed preset or from numbers parsed out of the code, and typeStringToGate builds
' the gate. Failures surface as the nested exception types.
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.PlotSettings
Imports System.Text.RegularExpressions
Namespace Data.Analysis
    ''' <summary>
    ''' This class reads the workspace format from CyoComp 3
    ''' The list of objects is here, and the corresponding parts that are changed are shown here
    ''' Workspace file, with surrounding objects:
    '''    minorversion [nothing changed]
    '''  MultiDimensionalDisplaySettings [nothing changed]
    '''  CytoSettingCollection [nothing changed]
    '''  Details     
    '''    TableView  
    '''    FileGroup  
    '''    FileSelection  
    '''  GroupbySelection  
    '''  DrawConfiguration 
    '''     Multiset
    '''        Set
    '''            Plot
    '''            DrawAxis
    '''            ScaleAxis [have not encountered a workspace with a logarithmic axis yet]
    '''            DrawSettings [nothing changed]
    '''            Gates
    '''                Gate
    '''                  GateArea
    '''                Gates
    '''                  GateArea
    '''                Gate
    ''' 
    ''' </summary>
    ''' <remarks>When reading files before CC3, these things have to be checked:
    ''' 1) DrawAxis Definition is always "x+y" and not "a/b", where x,y,a,b are channels
    ''' 2) We no longer have to find the corresponding filegroup to get the settings from the right device. Older version: "settings = preferences.tableView.getSettings(filegroup.machineType)"</remarks>
    Public Class CC3WorkspaceReader
        Inherits Object

        ''' <summary>
        ''' One logger, shared by all instances and named after the declaring type, which is found
        ''' through reflection.
        ''' </summary>
        Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType)

        ''' <summary>
        ''' _datafile is assigned before loading because the Workspace and every axis built during
        ''' the load read their channels and settings from it. Only an existing file with an .xml
        ''' extension is read, and any other file raises WorkspaceCouldntOpenException.
        ''' </summary>
        Public Sub New(fileName As String, datafile As DataFileWrapper)
            _datafile = datafile
            If IO.File.Exists(fileName) Then
                'Is there an extension?
                '-----------------------------
                Dim f As New IO.FileInfo(fileName)
                ' The comparison ignores case, so ".XML" or ".Xml" is accepted.
                If String.Equals(f.Extension, ".xml", StringComparison.OrdinalIgnoreCase) Then

                    _log.DebugFormat("Opening workspace from {0}", fileName)

                    'Read xml to a dataset
                    Dim ds As New DataSet
                    ' ReadSchema also reads any inline schema in the file. The casts done later,
                    ' such as xlog to Boolean and x/y to point coordinates, depend on the column
                    ' values converting cleanly.
                    ds.ReadXml(fileName, XmlReadMode.ReadSchema)

                    'Process workspace and fill the settings
                    loadWorkspaceFromDataSet(ds)

                Else
                    Throw New WorkspaceCouldntOpenException("The extension is incorrect (should be xml).")
                End If
            Else
                Throw New WorkspaceCouldntOpenException("The file does not exist.")
            End If
        End Sub

        ''' <summary>
        ''' Does the same processing on the DataSet held in the file's measurement parameters, with
        ''' no file or extension checks.
        ''' </summary>
        Public Sub New(datafile As DataFileWrapper)
            _datafile = datafile

            _log.DebugFormat("Opening workspace from datafile")

            loadWorkspaceFromDataSet(_datafile.MeasurementSettings.IIFParameters.xml)
        End Sub

        ''' <summary>
        ''' Works in two passes. The first pass classifies every table, and the second attaches
        ''' gates. The second pass needs the full list of plot codes from the first, so gate tables
        ''' are only searched once all tables have been seen.
        ''' </summary>
        Private Sub loadWorkspaceFromDataSet(dataset As DataSet)

            ' Default value, used when no table name contains "Version". A Version table replaces
            ' it.
            Dim slugVersion = New Version(2, 5, 6, 4)

            _workspace = New Workspace(_datafile)
            Dim setNames As New List(Of String)
            ' Stays False unless an EXCLUSIVE table's first cell is true.
            Dim exclusive As Boolean = False
            ' Sets are held here and added to the workspace only after their gates are attached.
            Dim sets As New List(Of CytoSet)

            'Er is een tabel, witch naam "CS-135" de device serial
            'met daarin
            'Default (all)   DarkGrey
            'SecondSet	Black

            For Each currentTable As DataTable In dataset.Tables
                ' The If chain tests names in a fixed order, so a table whose name matches several
                ' substrings is handled only by the first matching branch.
                If currentTable.TableName.Contains("CS-") Then 'then you are at a device
                    _workspace.OriginalMachine = currentTable.TableName

                    Dim machine As CytoSettings.SolraVikSetting
                    Try
                        ' Any lookup failure is replaced by WorkspaceCouldntOpenException that
                        ' names the serial. The original exception is not passed on.
                        machine = Machines.getCytoSettings(currentTable.TableName)
                    Catch ex As Exception
                        Throw New WorkspaceCouldntOpenException("The device serial number (" & currentTable.TableName & ") was not recognized.")
                    End Try
                    _log.DebugFormat("Device = {0} ({1})", _workspace.OriginalMachine, machine.name)

                    'In deze table zijn de gates
                    'deze workspace file is gemaakt op een machine van dit type
                    _log.Debug("Selsets: ")
                    ' Each row becomes one set, in row order, and that order is kept when the sets
                    ' are added to the workspace.
                    For Each currentRow As DataRow In currentTable.Rows
                        _log.DebugFormat("     {0}, {1}", currentRow("name"), currentRow("color"))

                        ' Only a row named exactly "Default (all)" becomes a DefaultSet. Every
                        ' other name becomes a gate-based set with that name, which is later used
                        ' to find its gate tables.
                        If currentRow("name") = "Default (all)" Then
                            sets.Add(New DefaultSet(_datafile, Color.FromName(currentRow("color")), 0, True))
                        Else
                            sets.Add(New gateBasedSet(currentRow("name"), Color.FromName(currentRow("color")), _datafile))
                        End If
                    Next
                ElseIf currentTable.TableName.Contains("EXCLUSIVE") Then
                    ' Reads only the first cell of the first row, so an EXCLUSIVE table with no
                    ' rows throws here.
                    _log.DebugFormat("Exclusive = {0}", currentTable.Rows(0).Item(0))
                    If currentTable.Rows(0).Item(0) Then
                        exclusive = True
                    End If
                    'De naam is de naam van de virtual channell
                ElseIf currentTable.TableName.Contains("VirtualChannel") Then
                    ' Numerator, denominator and operator are read by column position from the
                    ' first row only.
                    _log.DebugFormat("Found a virtualchannel num: {0}, den: {1}, op: {2}", currentTable.Rows(0).Item(0), currentTable.Rows(0).Item(1), currentTable.Rows(0).Item(2))

                    'cc3 virtualchannelfilters:  val numerator:Int=0;val denominator:Int=0;val operator:String="/"
                    'Virtual channels niet geimplementeerd. Dan klopt dit dan het plaatje niet meer.
                    Dim num As Integer = currentTable.Rows(0).Item(0)
                    Dim den As Integer = currentTable.Rows(0).Item(1)
                    Dim op As String = currentTable.Rows(0).Item(2)

                    ' Values other than 0, 0 and "/" are reported as a warning. In either case no
                    ' virtual channel is applied to the workspace.
                    If num <> 0 OrElse den <> 0 OrElse op <> "/" Then
                        _log.WarnFormat("   This virtual channel is meaningful, but we ignore it: {0}{1}{2}.", num, op, den)
                    End If
                    'DrawConfiguration > MultiSet
                ElseIf currentTable.TableName.Contains("type ") Then
                    'table name is <plotname>,< setname>
                    _log.DebugFormat("Plot : {0}", currentTable.TableName)

                    ' Split with a limit of 2 keeps everything after the first space, so "type
                    ' FWS-LEN" gives "FWS-LEN" and "type #CUST 1 2 3 4" gives "#CUST 1 2 3 4".
                    ' This code is the key for both the axes and the gate table names.
                    Dim cc2PlotType As String = Split(currentTable.TableName, " ", 2)(1)
                    '! this cc2TyoeCode is used to determine with axes were used on the plot. one can set the selection of the axes in the setting object to true.
                    setNames.Add(cc2PlotType)

                    ' The labels are only logged. The axes come from the plot code, not from these
                    ' labels.
                    Dim xLabelPlot As String = currentTable.Rows(0).Item("xlabel")
                    Dim yLabelPlot As String = currentTable.Rows(0).Item("ylabel")
                    _log.DebugFormat("     Plot labels: {0} - {1}", xLabelPlot, yLabelPlot)

                    'From here: setting.changeplottype in controls.vb
                    Dim axes As Axis() = retrieveAxes(cc2PlotType)
                    ' retrieveAxes returns the x axis at index 0 and the y axis at index 1.
                    Dim plotdef As DotPlotDefinition = New DotPlotDefinition(axes(0), axes(1))

                    _log.DebugFormat("     Understood these as: {0} - {1}", axes(0).Name, axes(1).Name)

                    'controls.vb L.1044 setses.vb L.1115	DotPlotDefinition.invertScale(isXAxis As Boolean, setName As String) 
                    Dim xlogScale As Boolean = currentTable.Rows(0).Item("xlog")
                    ' The log flags are set on the axes after the definition is built.
                    Dim ylogScale As Boolean = currentTable.Rows(0).Item("ylog")
                    plotdef.xAxis.isLog = xlogScale
                    plotdef.yAxis.isLog = ylogScale

                    _workspace.Dotplots.Add(plotdef)
                ElseIf currentTable.TableName.Contains("Version") Then
                    ' The four version parts come from named columns of the first row.
                    slugVersion = New Version(currentTable.Rows(0).Item("major"), currentTable.Rows(0).Item("minor"), currentTable.Rows(0).Item("build"), currentTable.Rows(0).Item("revision"))
                    _log.DebugFormat("CC3 version: {0}", slugVersion.ToString)

                End If
            Next

            ' Second pass: for each set, every plot code collected above is checked for a gate on
            ' that plot.
            For Each myselset As CytoSet In sets
                Dim br As gateBasedSet = TryCast(myselset, gateBasedSet)
                _log.DebugFormat("Looking for gates of set {0}", myselset.Name)
                ' TryCast gives Nothing for a DefaultSet or any other set that is not gate-based,
                ' so only gate-based sets receive gates.
                If Not (Object.Equals(br, Nothing)) Then 'this set has gates
                    For Each thisPlot As String In setNames

                        _log.DebugFormat("  Looking at plot {0}", thisPlot)

                        ' DataTableCollection returns Nothing for a missing table name. A plot
                        ' with no gate for this set is therefore skipped by the check below rather
                        ' than raising an error.
                        Dim table As DataTable = dataset.Tables(String.Format("{0},{1}", thisPlot, myselset.Name))

                        'Data(r).set(r) = <gatetype>,<gatename>,<xval1>,<yval1>,...,<xvaln>,<yvaln>

                        If Not (Object.Equals(table, Nothing)) AndAlso table.Rows.Count > 0 Then

                            ' The gate type is read from the first row only, so at most one gate
                            ' is made per plot and set.
                            Dim gateType As String = table.Rows(0).Item("type")
                            Dim pointlist As New List(Of PointF)
                            For points As Integer = 0 To table.Rows.Count - 1
                                ' Only rows with a non-empty type become points. For types "POLY",
                                ' "POLY", "", "POLY" the gate gets three points. Because row 0
                                ' supplies the gate type, a recognized type always comes with at
                                ' least one point.
                                If Not table.Rows(points).Item("type") = "" Then
                                    pointlist.Add(New PointF(table.Rows(points).Item("x"), table.Rows(points).Item("y")))
                                End If
                            Next
                            ' The axes are rebuilt from the plot code, so the gate gets its own
                            ' Axis objects rather than the ones held by the dot plot.
                            Dim t = retrieveAxes(thisPlot)
                            Dim xchannel As Axis = t(0)
                            Dim ychannel As Axis = t(1)

                            _log.DebugFormat("  Gate found. type = {0}, x = {1}, y = {2}", gateType, xchannel.Name, ychannel.Name)
                            ' An unsupported gate type raises GateNotSupportedException here, and
                            ' it is not caught in this method, so the whole load stops.
                            br.addGate(typeStringToGate(gateType, xchannel, ychannel, pointlist))
                        Else
                            _log.Debug("    No gates")
                        End If
                    Next
                Else
                    _log.Debug("    Not gatebased")
                End If
            Next

            ' Sets go into the workspace in device-table order, the default set included, with
            ' their gates already attached.
            For Each cs As CytoSet In sets
                _workspace.Sets.Add(cs)

            Next
            ' The exclusive flag is applied only after all sets have been added.
            _workspace.Sets.ExclusiveSets = exclusive


        End Sub
        ''' <summary>
        ''' Maps a fixed preset code to a dot plot built from the data file's current channel
        ''' settings. Most channels are looked up by channel type. Matching is exact and
        ''' case-sensitive, and any other code raises PlotNotRecognizedException.
        ''' </summary>
        Private Function retrievePresetPlot(plottypeString As String) As DotPlotDefinition
            Const cc2PresetAsymInert As String = "ASYM-INERT"
            Const cc2PresetFWSLEN As String = "FWS-LEN"
            Const cc2PresetFLR_FWS_AVG_SWS As String = "FLR/FWS-AVGSWS"
            Const cc2PresetFWS_FILL_NCELLS As String = "FWSFILL-NCELLS"
            Const cc2PresetSWS_FILL_FLR_FILL As String = "SWSFILL-FLRFILL"
            Const cc2PresetFLR_SIZE_AVG_SIZE As String = "FLRSIZE-AVGSIZE"
            Const cc2PresetRED_DEDICATED_Flyellow_flyred As String = "FLO/FLR-FLY/FLR"
            Const cc2PresetFWSL_vs_FWSR As String = "Alignment"

            ' Every preset except the alignment plot reads channels from this settings object.
            Dim psetting As CytoSettings.SolraVikSetting = _datafile.CytoSettings

            Select Case plottypeString
                ' Both axes use the FWS channel: inertia on x and asymmetry on y.
                Case cc2PresetAsymInert
                    Return _
                        New DotPlotDefinition(
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.Inertia,
                                        psetting),
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.Asymmetry,
                                        psetting))

                ' Both axes use the FWS channel: length on x and total on y.
                Case cc2PresetFWSLEN
                    ' length= cytoComp2.ChannelData.ParameterSelector.Total, Total  = cytoComp2.ChannelData.ParameterSelector.Raw
                    Return _
                        New DotPlotDefinition(
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.Length,
                                        psetting),
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.Total,
                                        psetting))

                ' x is the SWS average, and y is the ratio of FLRed total to FWS total.
                Case cc2PresetFLR_FWS_AVG_SWS
                    Return _
                        New DotPlotDefinition(
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.SWS),
                                        ChannelData.ParameterSelector.Average,
                                        psetting),
                            New RatioAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLRed),
                                        ChannelData.ParameterSelector.Total,
                                        psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.Total,
                                        psetting))

                ' Both axes use the FWS channel: number of cells on x and fill factor on y.
                Case cc2PresetFWS_FILL_NCELLS
                    Return _
                        New DotPlotDefinition(
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.NumberOfCells,
                                        psetting),
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        ChannelData.ParameterSelector.FillFactor,
                                        psetting))

                ' x is the SWS fill factor, and y is the FLRed fill factor.
                Case cc2PresetSWS_FILL_FLR_FILL
                    Return _
                        New DotPlotDefinition(
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.SWS),
                                        ChannelData.ParameterSelector.FillFactor,
                                        psetting),
                            New SingleAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLRed),
                                        ChannelData.ParameterSelector.FillFactor,
                                        psetting))

                ' Both axes are ratios. The x denominator is taken by list position 1 instead of
                ' by channel type, so this preset depends on the order of the channel list.
                Case cc2PresetFLR_SIZE_AVG_SIZE
                    Return _
                        New DotPlotDefinition(
                            New RatioAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FWS),
                                        CType(0, ChannelData.ParameterSelector),
                                        psetting.getChannellistItem(1),
                                        ChannelData.ParameterSelector.NumberOfCells,
                                        psetting),
                            New RatioAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLRed),
                                        ChannelData.ParameterSelector.Length,
                                        psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLRed),
                                        ChannelData.ParameterSelector.NumberOfCells,
                                        psetting))


                ' x is the FLYellow/FLRed total ratio, and y is the FLOrange/FLRed total ratio.
                Case cc2PresetRED_DEDICATED_Flyellow_flyred
                    Return _
                        New DotPlotDefinition(
                            New RatioAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLYellow),
                                        ChannelData.ParameterSelector.Total,
                                        psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLRed),
                                        ChannelData.ParameterSelector.Total,
                                        psetting),
                            New RatioAxis(psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLOrange),
                                        ChannelData.ParameterSelector.Total,
                                        psetting.getChannellistItemByType(CytoSettings.ChannelTypesEnum.FLRed),
                                        ChannelData.ParameterSelector.Total,
                                        psetting))


                ' FWSL and FWSR are looked up while the settings are in Optical_debugging mode,
                ' and the saved mode is put back on both paths. The settings are never left in
                ' debugging mode, even when the exception below is thrown.
                Case cc2PresetFWSL_vs_FWSR
                    'Curvature (difference in angle between the left and right FWS)
                    Dim tmpChannelMode As ChannelAccessMode = _datafile.CytoSettings.getChannelVisualisationMode
                    _datafile.CytoSettings.setChannelVisualisationMode(ChannelAccessMode.Optical_debugging)

                    Dim fwsl As ChannelWrapper = _datafile.CytoSettings.getChannellistItemByType(ChannelTypesEnum.FWSL)
                    Dim fwsr As ChannelWrapper = _datafile.CytoSettings.getChannellistItemByType(ChannelTypesEnum.FWSR)

                    ' Either channel missing means the machine has no left/right forward-scatter
                    ' pair, so no alignment plot can be built.
                    If Object.Equals(fwsl, Nothing) OrElse Object.Equals(fwsr, Nothing) Then
                        _datafile.CytoSettings.setChannelVisualisationMode(tmpChannelMode)
                        Throw New SolraVikDoesNotHaveThisChannelException("You're trying to build an alignment plot for a non-curvature machine!")
                    End If

                    _datafile.CytoSettings.setChannelVisualisationMode(tmpChannelMode)

                    ' Both axes are built after the mode is restored, from the channel wrappers
                    ' already fetched. Each plots the total of one channel.
                    Dim xAxisExample As New SingleAxis(fwsl, ChannelData.ParameterSelector.Total, _datafile.CytoSettings)
                    Dim yAxisExample As New SingleAxis(fwsr, ChannelData.ParameterSelector.Total, _datafile.CytoSettings)
                    Return New DotPlotDefinition(xAxisExample, yAxisExample)

                Case Else
                    Throw New PlotNotRecognizedException(plottypeString)
            End Select

        End Function
        ''' <summary>
        ''' Makes the connection from the enumerator string in CC3 to the axes of the plots
        ''' </summary>
        ''' <param name="plottypeString">Under cc2 this was the name of an enum. Under cc3 it's the name of an enumeration, that contains a number, then a number, and more than one number</param>
        Private Function retrieveAxes(plottypeString As String) As Axis()

            'Its name is for example "#RATIO 39 56 7 38 25 32 23 295" which may be part of a line:
            '"type #RATIO 41 51 8 40 23 32 195 295.dat"
            'there may be more than one decimal code
            Dim retX As Axis, retY As Axis
            ' Codes without "CUST" go to the presets. Custom codes are read from their space-led
            ' numbers with the regex \s\d+, and Integer.Parse accepts the leading space of each
            ' match. Too few numbers or a bad channel index surface as index or argument
            ' exceptions, which become PlotNotRecognizedException. Other exceptions pass through
            ' unchanged.
            Try


                ' A preset's own PlotNotRecognizedException is not one of the caught types, so it
                ' leaves this method as is.
                If Not plottypeString.Contains("CUST") Then ' known plot type
                    Dim p As DotPlotDefinition = retrievePresetPlot(plottypeString)
                    Return {p.xAxis, p.yAxis}
                Else ' custom plot type
                    If Not plottypeString.Contains("RATIO") Then ' not ratio
                        ' Non-ratio layout: number 0 is the x parameter selector, number 1 the x
                        ' channel index, number 2 the y selector and number 3 the y channel index.
                        ' Numbers after the fourth are ignored.
                        Dim a As MatchCollection = Regex.Matches(plottypeString, "\s\d+")
                        Dim channelType1 As ChannelData.ParameterSelector = Integer.Parse(a(0).Value)
                        Dim channelNr1 As ChannelWrapper = intToChannel(Integer.Parse(a(1).Value))
                        Dim channelType2 As ChannelData.ParameterSelector = Integer.Parse(a(2).Value)
                        Dim channelNr2 As ChannelWrapper = intToChannel(Integer.Parse(a(3).Value))
                        retX = New SingleAxis(channelNr1, channelType1, _datafile.CytoSettings)
                        retY = New SingleAxis(channelNr2, channelType2, _datafile.CytoSettings)
                    Else 'Is ratio
                        'There's a ratio
                        Dim rxry As MatchCollection = Regex.Matches(plottypeString, "\s\d+")
                        ' RATIOX layout: numbers 0 and 1 are the x numerator and denominator
                        ' selectors, numbers 2 and 3 the x numerator and denominator channels,
                        ' number 4 the y selector and number 5 the y channel.
                        If plottypeString.Contains("RATIOX") And Not (plottypeString.Contains("RATIOY")) Then
                            Dim xNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(2).Value))
                            Dim xDen As ChannelWrapper = intToChannel(Integer.Parse(rxry(3).Value))
                            Dim xtypeNum As ChannelData.ParameterSelector = Integer.Parse(rxry(0).Value)
                            Dim xtypeDen As ChannelData.ParameterSelector = Integer.Parse(rxry(1).Value)

                            Dim yNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(5).Value))
                            Dim ytype As ChannelData.ParameterSelector = Integer.Parse(rxry(4).Value)

                            retX = New RatioAxis(xNum, xtypeNum, xDen, xtypeDen, _datafile.CytoSettings)
                            retY = New SingleAxis(yNum, ytype, _datafile.CytoSettings)
                        ElseIf plottypeString.Contains("RATIOY") And Not (plottypeString.Contains("RATIOX")) Then
                            ' RATIOY layout: number 0 is the x selector, number 1 the x channel,
                            ' numbers 2 and 3 the y numerator and denominator selectors, and
                            ' numbers 4 and 5 the y numerator and denominator channels.
                            Dim xType As ChannelData.ParameterSelector = Integer.Parse(rxry(0).Value)
                            Dim xNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(1).Value))

                            Dim ytypeNum As ChannelData.ParameterSelector = Integer.Parse(rxry(2).Value)
                            Dim ytypeDen As ChannelData.ParameterSelector = Integer.Parse(rxry(3).Value)
                            Dim yNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(4).Value))
                            Dim yDen As ChannelWrapper = intToChannel(Integer.Parse(rxry(5).Value))

                            retX = New SingleAxis(xNum, xType, _datafile.CytoSettings)
                            retY = New RatioAxis(yNum, ytypeNum, yDen, ytypeDen, _datafile.CytoSettings)
                        Else 'both
                            'RATIOXRATIONY
                            Dim xtypeNum As ChannelData.ParameterSelector = Integer.Parse(rxry(0).Value)
                            Dim xtypeDen As ChannelData.ParameterSelector = Integer.Parse(rxry(1).Value)
                            Dim xxNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(2).Value))
                            Dim xyNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(3).Value))

                            Dim ytypeNum As ChannelData.ParameterSelector = Integer.Parse(rxry(4).Value)
                            Dim ytypeDen As ChannelData.ParameterSelector = Integer.Parse(rxry(5).Value)
                            Dim yxNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(6).Value))
                            Dim yyNum As ChannelWrapper = intToChannel(Integer.Parse(rxry(7).Value))

                            retX = New RatioAxis(xxNum, xtypeNum, xyNum, xtypeDen, _datafile.CytoSettings)
                            retY = New RatioAxis(yxNum, ytypeNum, yyNum, ytypeDen, _datafile.CytoSettings)
                        End If
                    End If
                End If
            Catch ex As IndexOutOfRangeException
                Throw New PlotNotRecognizedException(plottypeString)
            Catch ex As ArgumentOutOfRangeException
                Throw New PlotNotRecognizedException(plottypeString)
            End Try

            ' Only reached on the custom path, because presets return early.
            Return {retX, retY}

        End Function

        ''' <summary>
        ''' The index is used directly as a zero-based position in the channel list. If the index is
        ''' out of range and the list throws an index or argument exception, retrieveAxes reports it
        ''' as an unrecognized plot.
        ''' </summary>
        Private Function intToChannel(i As Integer) As ChannelWrapper
            'Base zero, as ChannelList is saved from 0 - N (and the xml file from 1-N+1)
            Return _datafile.CytoSettings.ChannelList.Item(i)
        End Function

        ''' <summary>
        ''' Turns a gate type and its points into a gate on the given axes. Type names are matched
        ''' exactly and case-sensitively. HOR and VER keep only one coordinate's extent, RECT keeps
        ''' the bounding box, and POLY keeps the points as given.
        ''' </summary>
        Private Shared Function typeStringToGate(t As String, xAxis As Axis, yAxis As Axis, pointList As List(Of PointF)) As Gate
            Select Case t

                ' The range covers the full x extent of the points. For x values 2, 5 and 3 this
                ' gives RangeGate(xAxis, 2, 5). The minimum and maximum start at the opposite
                ' extremes so that the first point sets both.
                Case "HOR"
                    'Range has to be the largest extend of the pointlist
                    Dim minx As Double = Double.MaxValue
                    Dim maxx As Double = Double.MinValue

                    For i As Integer = 0 To pointList.Count - 1
                        maxx = Math.Max(maxx, pointList(i).X)
                        minx = Math.Min(minx, pointList(i).X)
                    Next
                    Return New RangeGate(xAxis, minx, maxx)
                ' Same as HOR but over the y values, giving a range on the y axis.
                Case "VER"
                    Dim miny As Double = Double.MaxValue
                    Dim maxy As Double = Double.MinValue

                    For i As Integer = 0 To pointList.Count - 1
                        maxy = Math.Max(maxy, pointList(i).Y)
                        miny = Math.Min(miny, pointList(i).Y)
                    Next
                    Return New RangeGate(yAxis, miny, maxy)
                Case "POLY"
                    ' The same list object is handed to the gate, so the gate holds the caller's
                    ' list.
                    Return New PolygonGate(xAxis, yAxis, pointList)
                ' Builds the bounding box of all points. For points (1,4) and (3,2) the rectangle
                ' spans x 1 to 3 and y 2 to 4.
                Case "RECT"
                    'read x/y extends of a rectangle
                    Dim minx As Double = Double.MaxValue
                    Dim maxx As Double = Double.MinValue
                    Dim miny As Double = Double.MaxValue
                    Dim maxy As Double = Double.MinValue

                    For i As Integer = 0 To pointList.Count - 1
                        maxx = Math.Max(maxx, pointList(i).X)
                        minx = Math.Min(minx, pointList(i).X)
                        maxy = Math.Max(maxy, pointList(i).Y)
                        miny = Math.Min(miny, pointList(i).Y)
                    Next
                    Return New RectangleGate(xAxis, yAxis, minx, maxx, miny, maxy)
                Case Else
                    ' The message includes the type string and both axis names, so the user can
                    ' tell which gate failed.
                    Throw New GateNotSupportedException($"{t} on {xAxis.Name} vs {yAxis.Name}")
            End Select
        End Function
        ''' <summary>
        ''' Set by both constructors before loading, and used for settings and channel lookups
        ''' throughout.
        ''' </summary>
        Private _datafile As DataFileWrapper
        ''' <summary>
        ''' Created at the start of loadWorkspaceFromDataSet and filled during construction.
        ''' </summary>
        Private _workspace As Workspace
        ''' <summary>
        ''' Returns the workspace built during construction.
        ''' </summary>
        Public ReadOnly Property Workspace As Workspace
            Get
                Return _workspace
            End Get
        End Property

        ''' <summary>
        ''' Thrown when the file is missing, has the wrong extension, or names an unknown device
        ''' serial.
        ''' </summary>
        Public Class WorkspaceCouldntOpenException
            Inherits System.Exception

            Public Sub New(message As String)
                MyBase.New(message)
            End Sub

        End Class

        ''' <summary>
        ''' The message ends with the plot code that could not be resolved.
        ''' </summary>
        Public Class PlotNotRecognizedException
            Inherits Exception
            Public Sub New(plottype As String, Optional inner As Exception = Nothing)
                MyBase.New("A plot was not recognized in this workspace: Code " & plottype, inner)
            End Sub
        End Class
        ''' <summary>
        ''' The message ends with a prompt offering to continue and ignore the gate. Within this
        ''' class the exception still stops the load.
        ''' </summary>
        Public Class GateNotSupportedException
            Inherits Exception
            Public Sub New(gateDescription As String, Optional inner As Exception = Nothing)
                MyBase.New("A gatetype in this workspace is not supported: " & gateDescription & vbNewLine & "Press continue to ignore this gate.", inner)
            End Sub
        End Class
    End Class
End Namespace
