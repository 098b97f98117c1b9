Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports System.Drawing.Drawing2D
Imports ZedGraph
Imports SolraVik

Partial Public Class ctrlDotPlotViewPort

    ' Zedgraph lists supporting Density
    Private Class zlistCache

        Private _set As SolraVik.Data.Analysis.CytoSet
        Private _xAxis As SolraVik.Data.Analysis.Axis
        Private _yAxis As SolraVik.Data.Analysis.Axis

        Private _xStatistics As SetStatistics.RunningStats
        Private _yStatistics As SetStatistics.RunningStats
        Private _zlist As ZedGraph.PointPairList
        Private _zlistDensity As ZedGraph.PointPairList
        Private _densityRangeMax As Int32

        Private _radius As Int32 = 2 'radius for density compution
        Private _gp As GraphPane = Nothing 'graphpane for density calculation

        Private Shared newCacheCount As Integer = 0

        ''' <summary>
        ''' Holds one set's points on one pair of axes. It must not be reused for other axes;
        ''' changeAxes discards the whole cache.
        ''' </summary>
        Public Sub New(selset As SolraVik.Data.Analysis.CytoSet, xAxis As SolraVik.Data.Analysis.Axis, yAxis As SolraVik.Data.Analysis.Axis)
            newCacheCount += 1
            _set = selset
            _xAxis = xAxis
            _yAxis = yAxis
            Init()
        End Sub

        ''' <summary>
        ''' Points are added in ParticleIndices order, so point i of the list is particle
        ''' ParticleIndices(i); findNearestParticle relies on this. A set with no ParticleIndices
        ''' gives an empty list and empty statistics.
        ''' </summary>
        Public Sub Init()
            Dim PartInd As Integer()
            Dim PartIndLen As Integer
            Dim x As Single
            Dim y As Single


            PartInd = _set.ParticleIndices
            Dim xvals() As Single = _xAxis.GetValues(_set.datafile)
            Dim yvals() As Single = _yAxis.GetValues(_set.datafile)

            _zlist = New ZedGraph.PointPairList
            _xStatistics = New SetStatistics.RunningStats
            _yStatistics = New SetStatistics.RunningStats
            If PartInd IsNot Nothing Then
                PartIndLen = PartInd.Length - 1
                _zlist.Capacity = PartInd.Length

                For i = 0 To PartIndLen
                    x = xvals(PartInd(i))
                    y = yvals(PartInd(i))
                    _zlist.Add(x, y)
                    _xStatistics.Push(x)
                    _yStatistics.Push(y)
                Next
            End If
        End Sub

        Public ReadOnly Property SetID As Integer
            Get
                Return _set.ListID
            End Get
        End Property
        Public ReadOnly Property XStatistics As SetStatistics.RunningStats
            Get
                Return _xStatistics
            End Get
        End Property
        Public ReadOnly Property YStatistics As SetStatistics.RunningStats
            Get
                Return _yStatistics
            End Get
        End Property
        ''' <summary>
        ''' Reading this has a side effect. When the set is Invalid it drops the point lists and
        ''' statistics, so DataForSet throws and the statistics are Nothing until Recalculate or
        ''' Init runs. Callers read it only to decide whether to call Recalculate.
        ''' </summary>
        Public ReadOnly Property IsEmpty As Boolean
            Get
                If _set.Invalid Then
                    _zlist = Nothing
                    _zlistDensity = Nothing
                    _xStatistics = Nothing
                    _yStatistics = Nothing
                    Return True
                End If
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds the points from the set's current particle indices. If a density list was ever
        ''' requested, it is rebuilt with the last radius and pane given to DensityDataForSet.
        ''' </summary>
        Public Sub Recalculate()
            ' if not already done, this will build the cache.
            Init()
            If _gp IsNot Nothing Then
                ' also reinitialize the density cache list.
                _zlistDensity = DataForSet.Clone()
                calcBoxSumDensities(_radius, _gp)
            End If
        End Sub

        ''' <summary>
        ''' Data for this set, no need to refresh when zooming
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property DataForSet As ZedGraph.PointPairList
            Get
                If _zlist Is Nothing Then
                    Throw New Exception("zlistcache: NOT INITIALIZED")
                End If
                Return _zlist
            End Get
        End Property

        Public Sub clearDensitySet()
            _zlistDensity = Nothing
        End Sub

        ''' <summary>
        ''' Data for this set, including density, to be refreshed when zooming
        ''' </summary>
        ''' <param name="radius"></param>
        ''' <param name="gp"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property DensityDataForSet(radius As Integer, gp As GraphPane) As ZedGraph.PointPairList
            Get
                ' Radius and pane are stored on every call for later use by Recalculate. The
                ' density list is only computed when absent, so a new radius takes effect only
                ' after clearDensitySet.
                _radius = radius
                _gp = gp
                If _zlistDensity Is Nothing Then
                    _zlistDensity = DataForSet.Clone()
                    calcBoxSumDensities(radius, gp)
                End If
                Return _zlistDensity
            End Get
        End Property
        Public ReadOnly Property DensityRangeMax As Int32
            Get
                Return _densityRangeMax
            End Get
        End Property

        ''' <summary>
        ''' Fill the density list for quick display of  overlapgraph
        ''' </summary>
        ''' <param name="radius">Radius of the cicle wherein the neighbours are searched</param>
        ''' <param name="gp">graph pane</param>
        ''' <remarks></remarks>
        Private Sub calcBoxSumDensities(ByVal radius As Int32, gp As GraphPane)

            Dim w = CType(gp.Rect.Width, Integer)
            Dim h = CType(gp.Rect.Height, Integer)

            ' VB array bounds are upper indices, so both tables have w + 1 columns of h + 1 cells,
            ' one per pane pixel. dataCountTab gets raw per-pixel counts and htab gets the box
            ' sums.
            Dim htab(w)() As Int64
            Dim dataCountTab(w)() As Int64
            For i = 0 To dataCountTab.Length - 1
                ReDim htab(i)(h)
                ReDim dataCountTab(i)(h)
            Next
            ' First pass: count points per pixel using the pane's scale at the moment of the call.
            ' The result only matches that range and pane size, which is why SizeChanged drops the
            ' density lists.
            Parallel.ForEach(Of ZedGraph.PointPair)(_zlistDensity, Sub(point As ZedGraph.PointPair)
                                                                       Dim pointF As System.Drawing.PointF
                                                                       pointF = gp.GeneralTransform(point.X, point.Y, CoordType.AxisXYScale)
                                                                       If Math.Floor(pointF.X) >= 0 AndAlso Math.Floor(pointF.X) < dataCountTab.Length - 1 AndAlso
                                                                          Math.Floor(pointF.Y) >= 0 AndAlso Math.Floor(pointF.Y) < dataCountTab(0).Length - 1 Then 'In case user zooms in
                                                                           System.Threading.Interlocked.Increment(dataCountTab(CInt(Math.Floor(pointF.X)))(CInt(Math.Floor(pointF.Y))))
                                                                       End If
                                                                   End Sub)

            Dim columnSums As ULong() = New ULong(dataCountTab.Length - 1) {}
            Dim boxSum As ULong = 0

            ' Sliding-window box sum over the pixel table. For each row i2, columnSums(i1) gains
            ' the cell entering the window (i2 + radius) and loses the one leaving it (i2 -
            ' radius), so after the update it holds rows i2 - radius + 1 through i2 + radius of
            ' column i1, which is 2 * radius rows. Starting at -radius fills the window before row
            ' 0 is written.
            For i2 = 0 - radius To dataCountTab(0).Length + radius - 1

                For i1 = 0 To dataCountTab.Length - 1

                    If i2 + radius < dataCountTab(i1).Length Then
                        columnSums(i1) += dataCountTab(i1)(i2 + radius)
                    End If

                    If i2 - radius >= 0 Then
                        columnSums(i1) -= dataCountTab(i1)(i2 - radius)
                    End If

                Next

                ' The same window slides across the columns of columnSums, so boxSum covers a 2r
                ' by 2r block. Example: radius 2 at pixel (10, 10) sums columns 9..12 and rows
                ' 9..12, 16 pixels. Each subtraction removes a value added earlier in the same
                ' pass, so the unsigned sums never go below zero, and boxSum is back to 0 at the
                ' end of each row.
                For i1 = 0 - radius To dataCountTab.Length + radius - 1

                    If i1 + radius < dataCountTab.Length Then
                        boxSum += columnSums(i1 + radius)
                    End If
                    If i1 - radius >= 0 Then
                        boxSum -= columnSums(i1 - radius)
                    End If


                    ' Only positions inside the table are stored. The positions outside it only
                    ' fill and drain the running sums.
                    If i1 >= 0 And i2 >= 0 And i1 < dataCountTab.Length And i2 < dataCountTab(0).Length Then
                        htab(i1)(i2) = boxSum
                    End If

                Next
            Next

            ' The colour range maximum is the largest box sum from htab, the same values that go
            ' into ColorValue. rowMax has one slot more than there are columns. That slot
            ' stays 0 and cannot raise the maximum.
            Dim rowMax As ULong() = New ULong(dataCountTab.Length) {}
            For i1 = 0 To dataCountTab.Length - 1
                rowMax(i1) = htab(i1).Max
            Next

            _densityRangeMax = rowMax.Max
            ' Second pass: each point's box sum goes into ColorValue. The GradientByColorValue
            ' fill in drawSetWithDensity maps it onto the colour band between 0 and
            ' DensityRangeMax. Points outside the table keep whatever ColorValue they already had.
            Parallel.ForEach(Of ZedGraph.PointPair)(_zlistDensity, Sub(point As ZedGraph.PointPair)
                                                                       Dim pointF As System.Drawing.PointF = gp.GeneralTransform(point.X, point.Y, CoordType.AxisXYScale)
                                                                       If Math.Floor(pointF.X) >= 0 AndAlso Math.Floor(pointF.X) < htab.Length - 1 AndAlso
                                                                          Math.Floor(pointF.Y) >= 0 AndAlso Math.Floor(pointF.Y) < htab(0).Length - 1 Then 'In case user zooms in
                                                                           point.ColorValue = htab(CInt(Math.Floor(pointF.X)))(CInt(Math.Floor(pointF.Y)))
                                                                       End If
                                                                   End Sub)
        End Sub

        Public Overrides Function ToString() As String
            Return _set.Name
        End Function

    End Class

#Region "Variables"
    Private _xAxis As SolraVik.Data.Analysis.Axis
    Private _yAxis As SolraVik.Data.Analysis.Axis
    Private _currentMouseMode As MousePointerMode = MousePointerMode.Normal
    Private _currentSelectionStatus As SelectionStatus = SelectionStatus.Inactive
    Private _zlists() As zlistCache = {}
    Private _workfile As WorkFile
    Private Shared _zoomIcon As Icon
    Private Shared _zoomCursor As Cursor

    '' Layout settings.
    Private Shared WithEvents _layoutSettings As New DotPlotProps
#End Region 'Variables

#Region "Events"
    Public Event particleClicked(particleIndex As Integer)
    Public Event requestNewSet()
    Public Event newGateDrawn(gate As SolraVik.Data.Analysis.Gate)
    Public Event gateDeleted(selSet As gateBasedSet, xAxis As SolraVik.Data.Analysis.Axis, yAxis As SolraVik.Data.Analysis.Axis, silent As Boolean)
    Public Event updateGateDefinition(selSet As gateBasedSet, gate As SolraVik.Data.Analysis.Gate)
#End Region 'Events

#Region "Members for selecting gates"
    Private Shared ReadOnly _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private _mouseDownLocation As Point

    Enum MousePointerMode
        Normal
        Rectangle
        Freeform
        Polygon
        xRange
        yRange
        Zoom
        MoveGate
    End Enum

    Enum SelectionStatus
        Active
        Inactive
    End Enum

    Private _gateBuilder As GateBuilder = Nothing
    Private _gateMover As GateMover = Nothing
    Private _gateMoverSet As CytoSet = Nothing

#End Region 'Members for selecting gates

#Region "Constructor and destructor"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Initialize. The other ctrlDotPlotViewPort color standards
    ''' </summary>
    ''' <param name="other"></param>
    ''' <remarks></remarks>
    Public Sub init(other As ctrlDotPlotViewPort)
        ' Only the axes and the workfile are taken from the other viewport.
        Me.init(other._xAxis, other._yAxis, other._workfile)
    End Sub
    Public Sub init(xAxis As SolraVik.Data.Analysis.Axis, yAxis As SolraVik.Data.Analysis.Axis, w As WorkFile)
        init(xAxis:=xAxis, yAxis:=yAxis, w:=w, isPreview:=False)
    End Sub
    Public Sub init(xAxis As SolraVik.Data.Analysis.Axis, yAxis As SolraVik.Data.Analysis.Axis, w As WorkFile, isPreview As Boolean)
        _xAxis = xAxis
        _yAxis = yAxis
        _workfile = w

        tsbClearGate.Enabled = False
        tsbMoveGate.Enabled = False


        ' A preview shows no toolstrip and takes no input.
        If isPreview Then
            toolstrip1.Visible = False
            Me.Enabled = False
        End If
        ' Starts in Normal mode: left drag pans and middle drag zooms.
        Me.SelectionMode()

        dotPlotPane.CustomCursor = Cursors.Hand
        setGraphLayout()
        changeAxes(_xAxis, _yAxis)
    End Sub

    ''' <summary>
    ''' Initialize workfile cache. Use this to build the cached values on a background thread
    ''' after the Viewport is initialized.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitCache()
        ' Only visible sets are prepared here. Others are built on first use.
        For Each selset In _workfile.Sets
            If selset.Visible Then
                getDataForSetCache(selset)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clear workfile cache
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearCache()
        ' Leaves an empty array; getDataForSetCache grows it again on the next lookup.
        ReDim Me._zlists(-1)
    End Sub

    ''' <summary>
    ''' A deleted set leaves Nothing in its slot instead of being removed, so every remaining entry
    ''' stays at the index equal to its ListID.
    ''' </summary>
    Public Sub RemoveDeletedSetsFromCache(workfileSets As SetsList)
        Dim wlist As New List(Of zlistCache)
        For Each zcache As zlistCache In _zlists
            If zcache Is Nothing OrElse workfileSets.FindSetById(zcache.SetID) Is Nothing Then
                ' Set was deleted, remove from cache
                wlist.Add(Nothing) ' Add a space to saved cache array so we can use the index
            Else
                wlist.Add(zcache)
            End If
        Next
        ' Convert the list to an array
        Me._zlists = wlist.ToArray
    End Sub

    ''' <summary>
    ''' Entries are independent, so they are rebuilt in parallel. Only entries whose set is Invalid
    ''' are rebuilt, because IsEmpty is true only then.
    ''' </summary>
    Public Sub RecalculateCache()
        ' For a workfile cache, which has been reset (data for the sets may change when the 
        ' number of clusters is changed, while the cache contains sets also for the clusters
        ' Rebuild the cache 
        Parallel.ForEach(Of zlistCache)(_zlists, DirectCast(
                Sub(zlistEntry As zlistCache)
                    If zlistEntry IsNot Nothing AndAlso zlistEntry.IsEmpty Then
                        zlistEntry.Recalculate()
                    End If
                End Sub, Action(Of zlistCache)))
    End Sub

#End Region 'Constructor and destructor

    ''' <summary>
    ''' Get or create a pointer to the cached data for the given set
    ''' </summary>
    ''' <param name="selset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getDataForSetCache(selset As SolraVik.Data.Analysis.CytoSet) As zlistCache
        ' The cache array is indexed by ListID, so it grows to hold the largest ListID in the
        ' workfile. newid starts at 0, so there is always at least one slot.
        Dim newid As Integer
        Dim c As zlistCache
        For Each oneset In _workfile.Sets
            If newid < oneset.ListID Then
                newid = oneset.ListID
            End If
        Next
        If newid > _zlists.Length - 1 Then
            ReDim Preserve Me._zlists(newid)
        End If
        ' Entries whose set is no longer in the workfile are dropped on every lookup.
        For i = 0 To _zlists.Length - 1
            If _zlists(i) IsNot Nothing Then
                Dim stillFound As Boolean = False
                For Each oneset In _workfile.Sets
                    If _zlists(i).SetID = oneset.ListID Then
                        stillFound = True
                    End If
                Next
                If Not stillFound Then
                    _zlists(i) = Nothing
                End If
            End If
        Next

        ' A set with a negative ListID gets a new, uncached instance on every call, computed from
        ' scratch.
        If selset.ListID < 0 Then
            ' Create new cache
            c = New zlistCache(selset, _xAxis, _yAxis)
        Else
            ' Create new cache cell or check ID
            If _zlists(selset.ListID) Is Nothing OrElse _zlists(selset.ListID).SetID <> selset.ListID Then
                ' A slot whose cache reports a different SetID is replaced rather than reused.
                _zlists(selset.ListID) = New zlistCache(selset, _xAxis, _yAxis)
            End If
            c = _zlists(selset.ListID)
            ' IsEmpty clears the lists when the set became Invalid, and Recalculate refills them
            ' before they are returned.
            If c.IsEmpty Then c.Recalculate()
        End If

        Return c
    End Function

#Region "AxesManaging"
    Private Sub calcAndDisplayMeanAndSigma()
        ' plot calls this before it changes the scale. The statistics cover the selected set's
        ' points on the current axes.
        Dim zcache As zlistCache = getDataForSetCache(_workfile.SelectedSet)

        ' F uses the culture's default number of decimals, usually two, as in "Name (μ = 12.35, σ
        ' = 3.10)".
        dotPlotPane.GraphPane.XAxis.Title.Text = String.Format("{0} (μ = {1:F}, σ = {2:F})", _xAxis.Name, zcache.XStatistics.Mean(), zcache.XStatistics.StandardDeviation())
        dotPlotPane.GraphPane.YAxis.Title.Text = String.Format("{0} (μ = {1:F}, σ = {2:F})", _yAxis.Name, zcache.YStatistics.Mean(), zcache.YStatistics.StandardDeviation())
    End Sub
    Public ReadOnly Property Worksfile As WorkFile
        Get
            Return _workfile
        End Get
    End Property
    Public ReadOnly Property xAxis As SolraVik.Data.Analysis.Axis
        Get
            Return _xAxis
        End Get
    End Property
    Public ReadOnly Property yAxis As SolraVik.Data.Analysis.Axis
        Get
            Return _yAxis
        End Get
    End Property
    ''' <summary>
    ''' Change the axes and reset the zoom settings 
    ''' </summary>
    ''' <param name="xAxis"></param>
    ''' <param name="yAxis"></param>
    ''' <remarks></remarks>
    Public Sub changeAxes(xAxis As SolraVik.Data.Analysis.Axis, yAxis As SolraVik.Data.Analysis.Axis)
        ' Cached point lists hold values for the old axes, so all of them are discarded. One empty
        ' slot remains.
        ReDim Me._zlists(0) '' Remove cache
        _xAxis = xAxis
        _yAxis = yAxis
        setAxisProperties()
        If _xAxis.isLog Then
            dotPlotPane.GraphPane.XAxis.Type = AxisType.Log
        Else
            dotPlotPane.GraphPane.XAxis.Type = AxisType.Linear
        End If
        If _yAxis.isLog Then
            dotPlotPane.GraphPane.YAxis.Type = AxisType.Log
        Else
            dotPlotPane.GraphPane.YAxis.Type = AxisType.Linear
        End If

    End Sub

    Private Sub setAxisProperties()
        dotPlotPane.GraphPane.XAxis.Title.Text = _xAxis.Name
        dotPlotPane.GraphPane.YAxis.Title.Text = _yAxis.Name
    End Sub
#End Region 'AxesManaging

#Region "GraphLayout"
    Public Sub setGraphLayout()
        dotPlotPane.IsAntiAlias = _layoutSettings.AntiAliasing
        _layoutSettings.ApplySettingsToGraphPane(dotPlotPane.GraphPane)
    End Sub

    Public Shared ReadOnly Property LayoutSettings As DotPlotProps
        Get
            Return _layoutSettings
        End Get
    End Property

    Public Sub SetScalesAuto(autoScaleOn As Boolean)
        With Me.dotPlotPane.GraphPane
            .XAxis.Scale.MinAuto = autoScaleOn
            .XAxis.Scale.MaxAuto = autoScaleOn
            .YAxis.Scale.MinAuto = autoScaleOn
            .YAxis.Scale.MaxAuto = autoScaleOn

            .XAxis.Scale.SetupScaleData(dotPlotPane.GraphPane, dotPlotPane.GraphPane.XAxis)
            .YAxis.Scale.SetupScaleData(dotPlotPane.GraphPane, dotPlotPane.GraphPane.YAxis)

        End With
    End Sub


    ''' <summary>
    ''' Switching axis editing on freezes the current range and offers it for editing. Switching it
    ''' off returns to automatic scaling.
    ''' </summary>
    Private Sub tsbAxisScale_Click(sender As Object, e As EventArgs) Handles tsbAxisScale.Click
        If tsbAxisScale.Checked Then
            SetScalesAuto(False)

            AxisRangePane.setValues(dotPlotPane.GraphPane.XAxis.Scale.Min, dotPlotPane.GraphPane.XAxis.Scale.Max,
                                    dotPlotPane.GraphPane.YAxis.Scale.Min, dotPlotPane.GraphPane.YAxis.Scale.Max)
            ' Pinned to the top right corner, below the toolstrip. SizeChanged repeats this
            ' placement.
            AxisRangePane.Location = New Point(Me.Size.Width - _AxisRangePane.Size.Width, ToolStrip1.Size.Height)
            AxisRangePane.Visible = True
        Else
            SetScalesAuto(True)
            _AxisRangePane.Visible = False
        End If
        dotPlotPane.GraphPane.AxisChange()
        dotPlotPane.Invalidate()

    End Sub

    Private Sub ctrlDotPlotViewPort_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged
        ' The density tables are sized to the pane in pixels, so every resize invalidates them.
        ' They are rebuilt on the next plot.
        For i = 0 To _zlists.Count - 1
            If _zlists(i) IsNot Nothing Then
                _zlists(i).clearDensitySet()  ' Clear density lists, these will have to be recalculated
            End If
        Next
        If Me.AxisRangePane.Visible Then
            Me.AxisRangePane.Location = New Point(Me.Size.Width - _AxisRangePane.Size.Width, ToolStrip1.Size.Height)
        End If
    End Sub

    ''' <summary>
    ''' Values from the range pane are applied as fixed ranges; the auto flags were turned off when
    ''' the pane opened.
    ''' </summary>
    Private Sub _AxisRangePane_newValues(xmin As Double, xmax As Double, ymin As Double, ymax As Double) Handles AxisRangePane.newValues
        Me.dotPlotPane.GraphPane.XAxis.Scale.Min = xmin
        Me.dotPlotPane.GraphPane.XAxis.Scale.Max = xmax
        Me.dotPlotPane.GraphPane.YAxis.Scale.Min = ymin
        Me.dotPlotPane.GraphPane.YAxis.Scale.Max = ymax
        Me.dotPlotPane.GraphPane.AxisChange()
        Me.dotPlotPane.Invalidate()
    End Sub


    ''' <summary>
    ''' A Shared event keeps every subscribed instance referenced, which is why Dispose removes this
    ''' control's handler.
    ''' </summary>
    Public Shared Event LayoutSettingsChanged()

    ''' <summary>
    ''' Recalculate the set data (apply new zero values, new density values, etc.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ctrlDotPlotViewPort_LayoutSettingsChanged() Handles Me.LayoutSettingsChanged
        ' LayoutSettingsChanged is Shared and reaches every viewport. Viewports with no datafile
        ' yet, or already disposed, are skipped.
        If Not Object.Equals(_workfile.Datafile, Nothing) AndAlso Not Me.IsDisposed Then
            setGraphLayout()
            setAxisProperties()
            plot()
            dotPlotPane.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' All viewports share one DotPlotProps instance, so one property change restyles and replots
    ''' every open plot.
    ''' </summary>
    Private Shared Sub _layoutSettings_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _layoutSettings.PropertyChanged
        ' Pass through
        RaiseEvent LayoutSettingsChanged()
    End Sub

    ''' <summary>
    ''' Update only the set names (without changing the zoom setting for the graph). 
    ''' Used by CytoGraphListControl.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub updateSetNames()
        ' Follows the order plot leaves: the selected set's curve first, then the other
        ' visible sets in order.
        Dim i As Integer = 1
        For Each selset As SolraVik.Data.Analysis.CytoSet In _workfile.Sets
            If selset.ListID = _workfile.SelectedSet.ListID Then
                If (dotPlotPane.GraphPane.CurveList.Count > 0) Then
                    dotPlotPane.GraphPane.CurveList(0).Label.Text = selset.Name
                End If
            ElseIf selset.Visible Then
                If (i < dotPlotPane.GraphPane.CurveList.Count) Then
                    dotPlotPane.GraphPane.CurveList(i).Label.Text = selset.Name
                End If
                i += 1
            End If
        Next
        dotPlotPane.Invalidate()

    End Sub
#End Region 'GraphLayout

#Region "PlottingData"

    Private Sub drawSet(ByVal selset As SolraVik.Data.Analysis.CytoSet)

        ' Uses the plain list without density values, so nothing here depends on pane size.
        Dim curve As LineItem = dotPlotPane.GraphPane.AddCurve(selset.Name, getDataForSetCache(selset).DataForSet, Color.Transparent, SymbolType.Circle)
        curve.Line.IsVisible = False
        curve.Symbol.IsAntiAlias = True
        If _layoutSettings.SolidDots Then
            curve.Symbol.Fill.Type = FillType.Solid
        End If
        If (selset.ListID = _workfile.SelectedSet.ListID) Then
            ' Selected set ' Note: currently almost like setting a marker... (colorOfSet vs selectColorOfSet)
            curve.Symbol.Size = CSng(Math.Ceiling(_layoutSettings.DotSize * 1.2))
            ' The selected set gets dots 1.2 times larger, rounded up, and more opacity: alpha is
            ' DotTransp + 20 but at least 100. Example: DotSize 3 and DotTransp 50 give size 4 and
            ' alpha 100; DotTransp 200 gives alpha 220. Alpha is capped at 255, the most
            ' Color.FromArgb accepts.
            curve.Symbol.Border.Color = Color.FromArgb(Math.Min(255, Math.Max(_layoutSettings.DotTransp + 20, 100)), selset.colorOfSet)
            curve.Symbol.Fill.Color = curve.Symbol.Border.Color
            curve.Line.IsOptimizedDraw = True


        Else ' some other set.
            curve.Symbol.Size = _layoutSettings.DotSize
            curve.Symbol.Border.Color = Color.FromArgb(_layoutSettings.DotTransp, selset.colorOfSet)
            curve.Symbol.Fill.Color = curve.Symbol.Border.Color
            curve.Line.IsOptimizedDraw = True
        End If
        curve.Symbol.Border.IsVisible = False

    End Sub

    Private Sub drawSetWithDensity(ByVal selset As SolraVik.Data.Analysis.CytoSet)
        ' The density radius in pixels is one hundredth of the control's diagonal, at least 2.
        ' Example: 557 by 606 gives a diagonal of about 823.1, so the radius is 8 (CType rounds to
        ' the nearest integer).
        Dim bs_radius = CType((Math.Sqrt(Me.Width ^ 2 + Me.Height ^ 2)) / 100, Integer) ' Sqrt yields a decimal number, convert it

        If bs_radius < 2 Then bs_radius = 2

        Dim dataSet As ZedGraph.PointPairList = getDataForSetCache(selset).DensityDataForSet(bs_radius, dotPlotPane.GraphPane)
        Dim curve As LineItem = dotPlotPane.GraphPane.AddCurve(selset.Name, dataSet, Color.Transparent, SymbolType.Circle)
        curve.Line.IsVisible = False
        curve.Symbol.IsAntiAlias = True
        curve.Symbol.Type = SymbolType.Circle
        curve.Symbol.Size = CSng(Math.Ceiling(_layoutSettings.DotSize * 1.2))
        curve.Symbol.Border.Color = Color.Transparent

        ' The colour band is spread over each point's ColorValue between RangeMin and RangeMax.
        curve.Symbol.Fill = New Fill(selset.densityColorband.Colors)
        curve.Symbol.Fill.Type = FillType.GradientByColorValue
        curve.Symbol.Fill.SecondaryValueGradientColor = Color.Empty
        curve.Symbol.Border.IsVisible = False

        curve.Symbol.Fill.RangeMin = 0
        ' The slot is read by ListID, so this set needs a non-negative ListID. The lookup above
        ' has just filled that slot and its DensityRangeMax.
        curve.Symbol.Fill.RangeMax = _zlists(selset.ListID).DensityRangeMax
        curve.Line.IsOptimizedDraw = True

    End Sub


    Public Sub plot()
        dotPlotPane.GraphPane.CurveList.Clear()
        dotPlotPane.GraphPane.GraphObjList.Clear()
        If _layoutSettings.ShowMeanAndSigma Then
            calcAndDisplayMeanAndSigma()
        End If


        Dim minx As Single = Single.PositiveInfinity
        Dim maxx As Single = Single.NegativeInfinity
        Dim miny As Single = Single.PositiveInfinity
        Dim maxy As Single = Single.NegativeInfinity

        ' Get the min/max values for all sets 
        For Each selset As SolraVik.Data.Analysis.CytoSet In _workfile.Sets
            If selset.Visible Then
                Dim zcache As zlistCache = getDataForSetCache(selset)
                If zcache.XStatistics.Min < minx Then minx = zcache.XStatistics.Min
                If zcache.XStatistics.Max > maxx Then maxx = zcache.XStatistics.Max
                If zcache.YStatistics.Min < miny Then miny = zcache.YStatistics.Min
                If zcache.YStatistics.Max > maxy Then maxy = zcache.YStatistics.Max
            End If
        Next

        ' Auto flags and range are saved so that a range the user fixed survives the temporary
        ' full-data scale. At the end, an auto axis stays auto and is rescaled by AxisChange, and
        ' a fixed axis gets its saved range back.
        Dim xMaxIsAuto As Boolean = dotPlotPane.GraphPane.XAxis.Scale.MaxAuto
        Dim xMinIsAuto As Boolean = dotPlotPane.GraphPane.XAxis.Scale.MinAuto
        Dim yMaxIsAuto As Boolean = dotPlotPane.GraphPane.YAxis.Scale.MaxAuto
        Dim yMinIsAuto As Boolean = dotPlotPane.GraphPane.YAxis.Scale.MinAuto

        Dim xMax As Double = dotPlotPane.GraphPane.XAxis.Scale.Max
        Dim xMin As Double = dotPlotPane.GraphPane.XAxis.Scale.Min
        Dim yMax As Double = dotPlotPane.GraphPane.YAxis.Scale.Max
        Dim yMin As Double = dotPlotPane.GraphPane.YAxis.Scale.Min


        ' Before any curve is added, the scale is set to the extent of all visible sets.
        ' drawSetWithDensity bins points through the pane's current transform, so densities are
        ' computed on this full-data range and not on the user's zoom.
        dotPlotPane.GraphPane.XAxis.Scale.MaxAuto = False
        dotPlotPane.GraphPane.XAxis.Scale.MinAuto = False
        dotPlotPane.GraphPane.YAxis.Scale.MaxAuto = False
        dotPlotPane.GraphPane.YAxis.Scale.MinAuto = False

        dotPlotPane.GraphPane.XAxis.Scale.Min = minx
        dotPlotPane.GraphPane.XAxis.Scale.Max = maxx
        dotPlotPane.GraphPane.YAxis.Scale.Min = miny
        dotPlotPane.GraphPane.YAxis.Scale.Max = maxy

        ' AxisChange makes the full-data range part of the transform before densities are computed
        ' below.
        dotPlotPane.GraphPane.AxisChange()
        dotPlotPane.Invalidate()

        ' Plot the lowest (background) sets first and the higher ones on top of it
        Dim i As Int32 = 0

        For Each selset As SolraVik.Data.Analysis.CytoSet In _workfile.Sets
            ' The selected set is drawn even when it is not visible.
            If selset.Visible Or selset.ListID = _workfile.SelectedSet.ListID Then
                ' Density colouring goes to the selected set or, when the selected set has no
                ' particles, to every density set. With ShowDensities off no set gets it.
                If (selset.ListID = _workfile.SelectedSet.ListID Or (_workfile.SelectedSet.ParticleIndices.Length = 0 And selset.type = cytoSetType.DensitySet)) AndAlso My.Settings.ShowDensities Then
                    drawSetWithDensity(selset)
                Else
                    drawSet(selset)
                End If
                If selset.ListID = _workfile.SelectedSet.ListID Then
                    ' ZedGraph draws the curve list from last to first. Moving the selected set's
                    ' curve to index 0 therefore puts it on top of every other set; the large
                    ' negative offset means as far forward as possible.
                    dotPlotPane.GraphPane.CurveList.Move(i, -2147483647)
                End If
                i += 1
            End If
        Next


        ' GraphObjList was cleared above, so the marker is created again here.
        If Not object.Equals(_workfile.selectedParticle, Nothing) Then
            plotMarkerOnly()
        End If

        plotFixedDotsOnly()
        ' Restore values
        If xMaxIsAuto Then
            dotPlotPane.GraphPane.XAxis.Scale.MaxAuto = xMaxIsAuto
        Else
            dotPlotPane.GraphPane.XAxis.Scale.Max = xMax
        End If

        If xMinIsAuto Then
            dotPlotPane.GraphPane.XAxis.Scale.MinAuto = xMinIsAuto
        Else
            dotPlotPane.GraphPane.XAxis.Scale.Min = xMin
        End If

        If yMaxIsAuto Then
            dotPlotPane.GraphPane.YAxis.Scale.MaxAuto = yMaxIsAuto
        Else
            dotPlotPane.GraphPane.YAxis.Scale.Max = yMax
        End If

        If yMinIsAuto Then
            dotPlotPane.GraphPane.YAxis.Scale.MinAuto = yMinIsAuto
        Else
            dotPlotPane.GraphPane.YAxis.Scale.Min = yMin
        End If


        dotPlotPane.GraphPane.AxisChange()
        dotPlotPane.Invalidate()

    End Sub

    Private Function CreateMarker() As TextObj
        ' Create a marker (default is empty) to be set later
        Dim myPt As New TextObj("û", 0, 0, CoordType.AxisXYScale, AlignH.Center, AlignV.Center)
        myPt.FontSpec.FontColor = _layoutSettings.MarkerColor
        myPt.FontSpec.Family = "Wingdings"
        myPt.FontSpec.IsBold = False
        myPt.FontSpec.Border.IsVisible = False
        myPt.FontSpec.Fill.IsVisible = False
        myPt.FontSpec.Size = 20
        myPt.IsVisible = True
        ' plotMarkerOnly finds the marker by this tag. plotFixedDotsOnly calls ToString on every
        ' object's Tag, so every object added to GraphObjList needs a Tag.
        myPt.Tag = "marker"
        Return myPt
    End Function


    ''' <summary>
    ''' Show the marker for the selected particle
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub plotMarkerOnly()


        ' The string indexer searches GraphObjList by tag.
        Dim myPt As GraphObj = dotPlotPane.GraphPane.GraphObjList("marker")
        Dim mySelectedParticle As Particle = _workfile.selectedParticle

        If Not mySelectedParticle Is Nothing Then
            If Not myPt Is Nothing Then
                ' Modify its location
                myPt.Location.X = mySelectedParticle.getDataForAxis(_xAxis)
                myPt.Location.Y = mySelectedParticle.getDataForAxis(_yAxis)
            Else
                ' Create new marker and add to list
                myPt = CreateMarker()
                myPt.Location.X = mySelectedParticle.getDataForAxis(_xAxis)
                myPt.Location.Y = mySelectedParticle.getDataForAxis(_yAxis)
                dotPlotPane.GraphPane.GraphObjList.Add(myPt)
                Using g As Graphics = CreateGraphics()
                    dotPlotPane.GraphPane.AxisChange(g)
                End Using

            End If
        ElseIf Not myPt Is Nothing Then
            ' No particle selected, delete the marker from the list
            dotPlotPane.GraphPane.GraphObjList.Remove(myPt)
        End If

    End Sub

    ''' <summary>
    ''' Plot the move marker on the graph
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub plotMarker()
        ' Public routine for slider. do not change axis and range
        plotMarkerOnly()
        dotPlotPane.Invalidate()
    End Sub

    ''' <summary>
    ''' Plot the fixed dots on the scatterplot
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub plotFixedDots()
        ' Public routine for slider. do not change axis and range
        plotFixedDotsOnly()
        dotPlotPane.Invalidate()
    End Sub

    ''' <summary>
    ''' Plot the fixed dots
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub plotFixedDotsOnly()
        ' Clear all text objects with the tag "fixedDot"
        If dotPlotPane.GraphPane.GraphObjList.Count > 0 Then
            ' The loop runs backwards so that RemoveAt does not shift items not yet checked. Every
            ' object's Tag must be set here.
            For i As Int32 = dotPlotPane.GraphPane.GraphObjList.Clone.Count - 1 To 0 Step -1
                If dotPlotPane.GraphPane.GraphObjList(i).Tag.ToString = "fixedDot" Then
                    dotPlotPane.GraphPane.GraphObjList.RemoveAt(i)
                End If
            Next
        End If
        ' Make a mark for every fixed particle 
        For i As Int32 = 0 To _workfile.markedParticlesIDs.Count - 1
            ' Marks sit at the particle's values on the current axes. Every marked ID must resolve
            ' to a particle in the datafile.
            Dim txtObg As TextObj = New TextObj("£", CSng(_workfile.Datafile.getParticleByID(_workfile.markedParticlesIDs.Item(i)).getDataForAxis(_xAxis)), CSng(_workfile.Datafile.getParticleByID(_workfile.markedParticlesIDs.Item(i)).getDataForAxis(_yAxis)), CoordType.AxisXYScale, AlignH.Center, AlignV.Center)
            txtObg.FontSpec.FontColor = _layoutSettings.FixedDotsColor
            txtObg.FontSpec.Family = "Wingdings"
            txtObg.FontSpec.IsBold = False
            txtObg.FontSpec.Border.IsVisible = False
            txtObg.FontSpec.Fill.IsVisible = False
            txtObg.FontSpec.Size = 15
            txtObg.Tag = "fixedDot"
            dotPlotPane.GraphPane.GraphObjList.Add(txtObg)
        Next
    End Sub

    ''' <summary>
    ''' Used to preview a set adding it to the end of the stack 
    ''' In case of window for creating new sets, the new set is not
    ''' yet in the set list itself, so it can not be drawn by "plot()"
    ''' 
    ''' It can also be used to preview changes in density settings?
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Previewset(prevSet As SolraVik.Data.Analysis.CytoSet)
        ' The caller's set is renamed. The label is how an earlier preview curve is found and
        ' replaced; only the first match is removed, so one preview is shown at a time.
        prevSet.Name = "Preview"
        For i As Integer = 0 To dotPlotPane.GraphPane.CurveList.Count - 1
            Dim crv As CurveItem = dotPlotPane.GraphPane.CurveList.Item(i)
            If crv.Label.Text = "Preview" Then
                dotPlotPane.GraphPane.CurveList.Remove(crv)
                Exit For
            End If
        Next
        drawSet(prevSet)
        ' Moved to index 0 so it is drawn on top, because ZedGraph draws the list from last to
        ' first.
        dotPlotPane.GraphPane.CurveList.Move(dotPlotPane.GraphPane.CurveList.Count - 1, -2147483647)
        dotPlotPane.AxisChange()
        dotPlotPane.Invalidate()
    End Sub

    Public Sub plotAlignmentLines(lowerTolerance As Single, upperTolerance As Single)
        ' Plot the line where x = y and the line indicating the tolerance region, l = tolerance
        'Remove the previous alignment lines
        If dotPlotPane.GraphPane.CurveList.Count > 0 Then
            ' plotImageFocusLines removes curves with the same labels, so each of the two replaces
            ' the other's lines.
            For i As Int32 = dotPlotPane.GraphPane.CurveList.Clone.Count - 1 To 0 Step -1
                Dim labeltext As String = dotPlotPane.GraphPane.CurveList(i).Label.Text
                If labeltext = "x = y" OrElse labeltext = "Lower margin" OrElse labeltext = "Upper margin" Then
                    dotPlotPane.GraphPane.CurveList.RemoveAt(i)
                End If
            Next
        End If


        ' The names are crossed: xMin and xMax hold the Y range, and yMin and yMax hold the X
        ' range. They are restored crosswise below, so each axis gets its own range back.
        Dim xMin As Double = dotPlotPane.GraphPane.YAxis.Scale.Min
        Dim xMax As Double = dotPlotPane.GraphPane.YAxis.Scale.Max
        Dim yMin As Double = dotPlotPane.GraphPane.XAxis.Scale.Min
        Dim yMax As Double = dotPlotPane.GraphPane.XAxis.Scale.Max

        'Set scale to correlation plot scale
        dotPlotPane.GraphPane.XAxis.Scale.Max = Math.Max(dotPlotPane.GraphPane.XAxis.Scale.Max, dotPlotPane.GraphPane.YAxis.Scale.Max)
        ' Both axes briefly share the union of their ranges, so the x = y line runs along the
        ' diagonal. Example: X 0..100 and Y 10..200 both become 0..200.
        dotPlotPane.GraphPane.YAxis.Scale.Max = Math.Max(dotPlotPane.GraphPane.XAxis.Scale.Max, dotPlotPane.GraphPane.YAxis.Scale.Max)
        dotPlotPane.GraphPane.XAxis.Scale.Min = Math.Min(dotPlotPane.GraphPane.XAxis.Scale.Min, dotPlotPane.GraphPane.YAxis.Scale.Min)
        dotPlotPane.GraphPane.YAxis.Scale.Min = Math.Min(dotPlotPane.GraphPane.XAxis.Scale.Min, dotPlotPane.GraphPane.YAxis.Scale.Min)

        Dim linedata As New PointPairList()
        linedata.Add(dotPlotPane.GraphPane.XAxis.Scale.Min, dotPlotPane.GraphPane.YAxis.Scale.Min)
        linedata.Add(dotPlotPane.GraphPane.XAxis.Scale.Max, dotPlotPane.GraphPane.YAxis.Scale.Max)

        Dim myCurve As LineItem = dotPlotPane.GraphPane.AddCurve("x = y", linedata, Color.SteelBlue, SymbolType.None)
        myCurve.Line.Width = 2.0F

        Dim linedata1 As New PointPairList()
        ' The margin lines are y = x * (1 - lowerTolerance) and y = x * (1 + upperTolerance) over
        ' the shared range. Example: tolerances 0.1 and 0.2 give slopes 0.9 and 1.2.
        linedata1.Add(dotPlotPane.GraphPane.XAxis.Scale.Min, (dotPlotPane.GraphPane.YAxis.Scale.Min * (1 - lowerTolerance)))
        linedata1.Add(dotPlotPane.GraphPane.XAxis.Scale.Max, (dotPlotPane.GraphPane.YAxis.Scale.Max * (1 - lowerTolerance)))

        Dim myCurve1 As LineItem = dotPlotPane.GraphPane.AddCurve("Lower margin", linedata1, Color.DarkOrange, SymbolType.None)
        myCurve1.Line.Width = 1.5F
        myCurve1.Line.Style = Drawing2D.DashStyle.Dot


        Dim linedata2 As New PointPairList()
        linedata2.Add(dotPlotPane.GraphPane.XAxis.Scale.Min, (dotPlotPane.GraphPane.YAxis.Scale.Min * (1 + upperTolerance)))
        linedata2.Add(dotPlotPane.GraphPane.XAxis.Scale.Max, (dotPlotPane.GraphPane.YAxis.Scale.Max * (1 + upperTolerance)))

        Dim myCurve2 As LineItem = dotPlotPane.GraphPane.AddCurve("Upper margin", linedata2, Color.DarkOrange, SymbolType.None)
        myCurve2.Line.Width = 1.5F
        myCurve2.Line.Style = Drawing2D.DashStyle.Dot

        Dim countleft, withinmargin As Single
        countleft = 0
        withinmargin = 0
        Dim pare1, pare2 As Single
        Dim indices As Int32() = _workfile.SelectedSet.ParticleIndices
        Dim xvalues As Single() = xAxis.GetValues(_workfile.SelectedSet.datafile)
        Dim yvalues As Single() = yAxis.GetValues(_workfile.SelectedSet.datafile)

        For i As Int32 = 0 To indices.Length - 1
            pare1 = xvalues(indices(i))
            pare2 = yvalues(indices(i))
            ' Left biased counts particles with x greater than y. Ties and all others are reported
            ' as right biased through 1 - countleft.
            If pare1 > pare2 Then
                countleft = countleft + 1
            End If
            ' A particle with x = 0 gives an infinite or NaN ratio and is never counted as within
            ' the margin.
            If pare2 / pare1 > (1 - lowerTolerance) AndAlso pare2 / pare1 < (1 + upperTolerance) Then
                withinmargin = withinmargin + 1
            End If
        Next
        ' These are fractions of the selected set's size. An empty set gives 0 / 0, so both
        ' fractions become NaN.
        countleft = countleft / _workfile.SelectedSet.ParticleIndices.Length
        withinmargin = withinmargin / _workfile.SelectedSet.ParticleIndices.Length

        ' The user's ranges are restored. The lines keep the coordinates computed on the shared
        ' range.
        dotPlotPane.GraphPane.YAxis.Scale.Min = xMin
        dotPlotPane.GraphPane.YAxis.Scale.Max = xMax
        dotPlotPane.GraphPane.XAxis.Scale.Min = yMin
        dotPlotPane.GraphPane.XAxis.Scale.Max = yMax

        ' Percent format with a line break. Example: countleft 0.25 shows 25 % left biased and 75
        ' % right biased.
        dotPlotPane.GraphPane.Title.Text = String.Format("{4}: {0:p} left biased - {1:p}  right biased {2} {3:p} within margin", countleft, 1 - countleft, vbNewLine, withinmargin, _workfile.SelectedSet.Name)
        dotPlotPane.GraphPane.Title.IsVisible = True
        dotPlotPane.GraphPane.Title.FontSpec.Size = 12
        dotPlotPane.Invalidate()

    End Sub

    ''' <summary>
    ''' Recalculate all data lists
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RecalculateZlists()
        ' Sequential version of RecalculateCache, with the same rule.
        For Each zcache As zlistCache In _zlists
            If zcache IsNot Nothing AndAlso zcache.IsEmpty Then    ' If not empty, no need to re-init...
                zcache.Recalculate()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Show the zones marked as above, inside and below with different colors
    '''  + show the counts
    ''' </summary>
    ''' <param name="lowerLimit"></param>
    ''' <param name="upperLimit"></param>
    ''' <param name="aboveCount"></param>
    ''' <param name="insideCount"></param>
    ''' <param name="belowCount"></param>
    ''' <remarks></remarks>
    Public Sub plotImageFocusLines(ByVal lowerLimit As Single, ByVal upperLimit As Single, ByVal aboveCount As String, ByVal insideCount As String, ByVal belowCount As String)

        'Remove the previous alignment lines
        If dotPlotPane.GraphPane.CurveList.Count > 0 Then
            For i As Int32 = dotPlotPane.GraphPane.CurveList.Clone.Count - 1 To 0 Step -1
                Dim labeltext As String = dotPlotPane.GraphPane.CurveList(i).Label.Text
                If labeltext = "x = y" OrElse labeltext = "Lower margin" OrElse labeltext = "Upper margin" Then
                    dotPlotPane.GraphPane.CurveList.RemoveAt(i)
                End If
            Next
        End If

        ' Create plot date, square = square area if the image has the right focus
        Dim linedata As New PointPairList()
        linedata = New PointPairList()
        ' Lines y = x * limit over the current X range. Example: lowerLimit 0.5 on X 0..100 runs
        ' from (0, 0) to (100, 50).
        linedata.Add(dotPlotPane.GraphPane.XAxis.Scale.Min, dotPlotPane.GraphPane.XAxis.Scale.Min * lowerLimit)
        linedata.Add(dotPlotPane.GraphPane.XAxis.Scale.Max, dotPlotPane.GraphPane.XAxis.Scale.Max * lowerLimit)
        Dim myCurve As LineItem = dotPlotPane.GraphPane.AddCurve("Lower margin", linedata, Color.DarkBlue, SymbolType.None)
        myCurve.Line.Width = 2.0F

        linedata = New PointPairList()
        linedata.Add(dotPlotPane.GraphPane.XAxis.Scale.Min, dotPlotPane.GraphPane.XAxis.Scale.Min * upperLimit)
        linedata.Add(dotPlotPane.GraphPane.XAxis.Scale.Max, dotPlotPane.GraphPane.XAxis.Scale.Max * upperLimit)
        Dim myCurve2 As LineItem = dotPlotPane.GraphPane.AddCurve("Upper margin", linedata, Color.DarkRed, SymbolType.None)
        myCurve2.Line.Width = 2.0F

        'plot stuff on the graph
        dotPlotPane.GraphPane.Title.Text = String.Format("Images focussed -  above: {0} inside: {1} below: {2} ", aboveCount, insideCount, belowCount)
        dotPlotPane.GraphPane.Title.IsVisible = True
        dotPlotPane.GraphPane.Title.FontSpec.Size = 12
        dotPlotPane.Invalidate()

    End Sub

#End Region 'PlottingData

#Region "MouseEvents"

    Private Sub TimeGraph_ContextMenuBuilder(sender As ZedGraphControl, menuStrip As ContextMenuStrip, mousePt As Point, objState As ZedGraphControl.ContextMenuObjectState) Handles dotPlotPane.ContextMenuBuilder
        'Make "save as" the first item in the menu
        Dim count As Int32 = 0
        ' ZedGraph's own save item is replaced by one that opens dlgExportImages, at the same
        ' position in the menu.
        For Each item As ToolStripMenuItem In menuStrip.Items
            If CStr(item.Tag) = "save_as" Then
                Dim save_item As New ToolStripMenuItem
                save_item.Name = "save_as"
                save_item.Tag = "save_as"
                save_item.Text = "Save Image As..."
                AddHandler save_item.Click, AddressOf SaveImageAsHandler
                ' The loop exits right after this because the collection has just changed.
                menuStrip.Items.Insert(count, save_item)
                menuStrip.Items.Remove(item)
                Exit For
            End If
            count = count + 1
        Next
    End Sub


    Private Sub SaveImageAsHandler(ByVal sender As Object, ByVal e As EventArgs) Handles tsbSaveImage.Click
        Try
            Using ImageExportSettingsDialog As New dlgExportImages(dotPlotPane.GraphPane, _layoutSettings, "")
                ImageExportSettingsDialog.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("An error occured while saving the image: '{0}'", ex.Message), "Image Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub dotPlotPane_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles dotPlotPane.KeyDown
        ' The mode is converted to Boolean here. Escape is therefore ignored in Normal mode (value
        ' 0) and handled in every other mode.
        If e.KeyCode = System.Windows.Forms.Keys.Escape AndAlso _currentMouseMode Then
            If _currentSelectionStatus = SelectionStatus.Active Then
                cancelSelectionOperation()
            End If
            If Not _gateMover Is Nothing Then
                Me.CancelGateMoveOperation()
                Me.dotPlotPane.Invalidate()
            End If
            Me.Invalidate() ' Update the screen 
        End If
    End Sub

    Private Sub findNearestParticle(mouseloc As Point)
        If _workfile.SelectedSet.Visible Then
            ' Find corresponding particle.
            Dim iPoint As Integer = -1

            'Need to find out which curve is selected as target graph
            Dim iTarget As ZedGraph.CurveItem = Nothing

            ' The string indexer returns the first curve whose label equals the set name.
            Dim dselected As ZedGraph.CurveItem = dotPlotPane.GraphPane.CurveList().Item(_workfile.SelectedSet.Name)
            If Not Object.Equals(Nothing, dselected) Then
                dotPlotPane.GraphPane.FindNearestPoint(mouseloc, dselected, iTarget, iPoint)
                If Not Object.Equals(iTarget, Nothing) Then

                    ' Curve points follow ParticleIndices order (zlistCache.Init), so iPoint maps
                    ' back to a particle index through that array.
                    If iPoint <= _workfile.SelectedSet.ParticleIndices.Count - 1 Then
                        RaiseEvent particleClicked(_workfile.SelectedSet.ParticleIndices(iPoint))
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub dotPlotPane_AfterPaintEvent(e As System.Windows.Forms.PaintEventArgs) Handles dotPlotPane.AfterPaintEvent
        ' Paint if there is any selection ongoing.
        If _currentSelectionStatus = SelectionStatus.Active AndAlso Not Object.Equals(Nothing, _gateBuilder) Then
            _gateBuilder.draw(e.Graphics)
        End If

        ' This is recomputed on every paint: cleared here and set again if the selected set has a
        ' gate on these axes. hasGates reads this button, so it reflects the most recent paint.
        tsbClearGate.Enabled = False

        For i = 0 To _workfile.Sets.Count - 1
            If _workfile.Sets(i).type = cytoSetType.GateBasedSet Then
                Dim gbset As gateBasedSet = TryCast(_workfile.Sets(i), gateBasedSet)

                For g = 0 To gbset.allGates.Count - 1
                    Try
                        ' If the set has a gate in this dimension
                        If gbset.allGates(g).HasAxis(xAxis, yAxis) Then
                            If _workfile.Sets(i).ListID = _workfile.SelectedSet.ListID Then
                                tsbClearGate.Enabled = True
                                tsbMoveGate.Enabled = True
                                ' While a move is active, the mover draws the selected set's gate
                                ' at its moved position instead of the stored gate.
                                If Not _gateMover Is Nothing Then
                                    _gateMover.Draw(e.Graphics)
                                Else
                                    drawGate(gbset.allGates(g), gbset, e.Graphics)
                                End If
                            Else
                                drawGate(gbset.allGates(g), gbset, e.Graphics)
                            End If
                        End If
                    Catch exc As Exception
                        _log.Error("Error drawing gate!", exc)
                        MessageBox.Show("Error Drawing Gates", exc.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                Next g
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns true if the set has a gate in this dimension
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function hasGates() As Boolean
        Return tsbClearGate.Enabled
    End Function

#Region "Mouse events"

    Private Sub DrawGateOutline(grphcs As Graphics, gate As IGate, color As Color, lineWidth As Int32)
        Using path As GraphicsPath = CreateGraphicsPath(gate), brush As New SolidBrush(color), pen As New Pen(brush, lineWidth)
            grphcs.DrawPath(pen, path)
        End Using
    End Sub

    Private Sub DrawGateFill(grphcs As Graphics, gate As IGate, color As Color, alpha As Int32)
        Using path As GraphicsPath = CreateGraphicsPath(gate), brush As New SolidBrush(Color.FromArgb(alpha, color))
            grphcs.FillPath(brush, path)
        End Using
    End Sub

    ''' <summary>
    ''' Create a graphicspath based on the gate definition, 
    ''' represents a gate object, calculated on the fly, based on axes and ranges.
    ''' This lets you zoom in and still see the correct gates.
    ''' </summary>
    ''' <param name="gate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateGraphicsPath(gate As IGate) As GraphicsPath
        Dim transformedPointList As List(Of PointF) = TransformPointList(gate.GetOutline(_xAxis, _yAxis))
        ' Create graphicspath
        Dim path As New GraphicsPath()
        ' CloseFigure joins the last point to the first, so the outline is always drawn as a
        ' closed region.
        path.AddLines(transformedPointList.ToArray())
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Convert the outline, which is in axis values, into coordinates within the dotplotpane
    ''' </summary>
    ''' <param name="pl"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TransformPointList(pl As List(Of PointF)) As List(Of PointF)
        ' Gate outlines may contain infinite coordinates. These are clamped to the control edges:
        ' on X negative infinity to pixel 0 and positive infinity to the last pixel; on Y, which grows
        ' downward on screen, positive infinity to pixel 0 and negative infinity to the last pixel,
        ' in control coordinates. Finite points go through the pane's current scale, so outlines
        ' follow zoom and pan.
        Return (From p As PointF In pl
                Select If(Single.IsInfinity(p.X) OrElse Single.IsInfinity(p.Y),
                    New PointF(
                              If(Single.IsNegativeInfinity(p.X),
                                 0,
                                  If(Single.IsPositiveInfinity(p.X),
                                      dotPlotPane.Width - 1,
                                      dotPlotPane.GraphPane.GeneralTransform(p, CoordType.AxisXYScale).X)),
                              If(Single.IsNegativeInfinity(p.Y),
                                 dotPlotPane.Height - 1,
                                  If(Single.IsPositiveInfinity(p.Y),
                                      0,
                                      dotPlotPane.GraphPane.GeneralTransform(p, CoordType.AxisXYScale).Y))),
                    dotPlotPane.GraphPane.GeneralTransform(p, CoordType.AxisXYScale))).ToList
    End Function

    Private Sub drawGate(gate As Gate, selset As gateBasedSet, g As Graphics)

        g.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        g.CompositingQuality = Drawing2D.CompositingQuality.AssumeLinear

        DrawGateFill(g, gate, selset.colorOfSet, LayoutSettings.GateAlpha)
        DrawGateOutline(g, gate, selset.colorOfSet, CInt(LayoutSettings.GateLinewidth))

    End Sub

#End Region 'Mouse events

#End Region 'MouseEvents

#Region "MouseModeManaging"

    Private Sub cancelSelectionOperation()
        _currentSelectionStatus = SelectionStatus.Inactive
        dotPlotPane.Invalidate()
    End Sub

    Public Sub clearCurrentGate()
        ' Deleting is skipped while a gate is being drawn. The last argument False marks a user
        ' deletion, unlike the silent replacement in startNewGateBuilder.
        If _currentSelectionStatus = SelectionStatus.Inactive Then
            RaiseEvent gateDeleted(_workfile.SelectedSet, _xAxis, _yAxis, False)
        End If
    End Sub

    ''' <summary>
    ''' Start a new gate builder. 
    '''  Inputs:  gate type
    '''  Outputs: a gatebuilder in a initial state.
    ''' Preconditions: gatebuilders are not active.
    ''' Postconditions: one active gatebuider of the correct type.
    ''' </summary>
    ''' <param name="type"></param>
    ''' <remarks></remarks>
    Private Sub startNewGateBuilder(type As MousePointerMode)
        ' "Default (all)" and sets that are not gate-based cannot hold a drawn gate. requestNewSet
        ' must leave a gateBasedSet selected, because the TryCast result below is used without a
        ' check.
        If _workfile.SelectedSet.Name = "Default (all)" OrElse _workfile.SelectedSet.type <> cytoSetType.GateBasedSet Then
            RaiseEvent requestNewSet()
        End If
        ' A set keeps one gate per axis pair. An existing one is removed silently (last argument
        ' True) before the new one is drawn.
        If (TryCast(_workfile.SelectedSet, gateBasedSet)).hasGateInDimension(xAxis, yAxis) Then
            RaiseEvent gateDeleted(_workfile.SelectedSet, xAxis, yAxis, True)
        End If
        ' Any other mode leaves _gateBuilder as it was.
        Select Case type
            Case MousePointerMode.xRange
                _gateBuilder = New RangeXGateBuilder(_workfile.SelectedSet, dotPlotPane)
            Case MousePointerMode.yRange
                _gateBuilder = New RangeYGateBuilder(_workfile.SelectedSet, dotPlotPane)
            Case MousePointerMode.Rectangle
                _gateBuilder = New RectangleGateBuilder(_workfile.SelectedSet, dotPlotPane)
            Case MousePointerMode.Polygon
                _gateBuilder = New PolygonGateBuilder(_workfile.SelectedSet, dotPlotPane)
            Case MousePointerMode.Freeform
                _gateBuilder = New FreeformGateBuilder(_workfile.SelectedSet, dotPlotPane)
        End Select
    End Sub

    Private Sub SignalNewGate()
        ' The gate is read before the builder is disposed.
        Dim g As Gate = _gateBuilder.getGate(xAxis, yAxis)
        Dim builder As GateBuilder = _gateBuilder
        ' The field is cleared before Dispose and before tsbSelectorTool_Click, because that
        ' method disposes any builder still held in the field.
        _gateBuilder = Nothing
        builder.Dispose()
        ' Finishing a gate always returns the control to Normal mode. The event is raised
        ' afterwards, when the toolbar is already reset.
        tsbSelectorTool_Click(Nothing, Nothing)

        RaiseEvent newGateDrawn(g)
    End Sub

    Private Function dotPlotPane_MouseDownEvent(sender As ZedGraphControl, e As System.Windows.Forms.MouseEventArgs) As Boolean Handles dotPlotPane.MouseDownEvent
        _mouseDownLocation = e.Location
        Select Case _currentMouseMode
            Case MousePointerMode.Normal  ' Handled by follow-up MouseUp event.
                Return False
            Case MousePointerMode.Zoom
                Return False
            ' There are two ways to finish. Drag and release is handled in MouseUp. Otherwise the
            ' user clicks, releases without moving, and clicks again, which arrives here while the
            ' selection is still active.
            Case MousePointerMode.Rectangle, MousePointerMode.Freeform, MousePointerMode.xRange, MousePointerMode.yRange
                ' See whether there is a selection operation active
                If _currentSelectionStatus = SelectionStatus.Inactive Then
                    ' start a new selection
                    startNewGateBuilder(_currentMouseMode)
                    _gateBuilder.addPoint(e.Location, False)
                    _currentSelectionStatus = SelectionStatus.Active

                Else
                    ' Selection done, check if new gate was drawn, if so, update workfile
                    SignalNewGate()
                    ' Restore to inactive state.
                    _currentSelectionStatus = SelectionStatus.Inactive

                End If
                Return True
            Case MousePointerMode.Polygon
                If _currentSelectionStatus = SelectionStatus.Inactive Then
                    ' No polygon ongoing. Start a new one
                    startNewGateBuilder(MousePointerMode.Polygon)
                    _gateBuilder.addPoint(e.Location, True)
                    _currentSelectionStatus = SelectionStatus.Active
                Else
                    ' A polygon finishes only on a click near its first point. Every other click
                    ' adds a vertex.
                    If DirectCast(_gateBuilder, PolygonGateBuilder).isCloseToFirstPoint(e.Location) Then
                        ' Finish polygon
                        SignalNewGate()
                        _currentSelectionStatus = SelectionStatus.Inactive
                    Else
                        ' Stay in polygon mode.
                        _gateBuilder.addPoint(e.Location, False)
                    End If

                End If
                Return True
            Case MousePointerMode.MoveGate
                ' StartGateMoveOperation sets _gateMover when this mode is entered, and the move
                ' handlers below rely on it.
                Return _gateMover.OnMouseDownEvent(sender, e)
            Case Else
                Return False
        End Select
    End Function

    Private Function dotPlotPane_MouseMoveEvent(sender As ZedGraphControl, e As System.Windows.Forms.MouseEventArgs) As Boolean Handles dotPlotPane.MouseMoveEvent
        Select Case _currentMouseMode
            Case MousePointerMode.Normal  ' Handled by follow-up MouseUp event.
                Return False
            Case MousePointerMode.Zoom
                Return False
            Case MousePointerMode.Rectangle, MousePointerMode.Polygon, MousePointerMode.xRange, MousePointerMode.yRange
                ' Move location of last point in a poly/midpoint of a rectangle. 
                ' Can skip redraw when the status is not active.
                If _currentSelectionStatus = SelectionStatus.Active Then
                    _gateBuilder.addPoint(e.Location, True)
                End If

                Return True
            Case MousePointerMode.Freeform
                ' Add a point to the current gate if in selection mode.
                If _currentSelectionStatus = SelectionStatus.Active Then
                    _gateBuilder.addPoint(e.Location, False)
                End If
                Return True
            Case MousePointerMode.MoveGate
                Return _gateMover.OnMouseMoveEvent(sender, e)
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Mouse up event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <returns>True if a drag operation is ongoing and the cursor should change.</returns>
    ''' <remarks></remarks>
    Private Function dotPlotPane_MouseUpEvent(sender As ZedGraphControl, e As System.Windows.Forms.MouseEventArgs) As Boolean Handles dotPlotPane.MouseUpEvent
        ' Identical down and up positions count as a click. Any movement counts as a drag.
        If e.Location = _mouseDownLocation Then
            ' Just clicking commands.
            Select Case _currentMouseMode
                Case MousePointerMode.Normal, MousePointerMode.Zoom
                    If e.Button = System.Windows.Forms.MouseButtons.Left Then
                        'Particle is clicked
                        If ((System.Windows.Input.Keyboard.Modifiers And System.Windows.Input.ModifierKeys.Alt) > 0) Then
                            'User pressed "reset"
                            SetScalesAuto(True)
                            ' Alt+click restores automatic scaling instead of selecting a
                            ' particle. The modifier state is read through System.Windows.Input.
                            dotPlotPane.AxisChange()
                            dotPlotPane.Invalidate()
                        Else
                            findNearestParticle(e.Location)
                        End If
                    End If
                    Return False
                ' After a click without movement the selection stays active, and the next
                ' MouseDown finishes it.
                Case MousePointerMode.Rectangle, MousePointerMode.Freeform, MousePointerMode.xRange, MousePointerMode.yRange
                    ' Already drawn.
                    Return True
                Case MousePointerMode.MoveGate
                    ' Commit gate.
                    Return _gateMover.OnMouseUpEvent(sender, e)
                Case Else
                    Return False
            End Select
        Else
            ' Takes care of dragging operations.
            Select Case _currentMouseMode
                Case MousePointerMode.Rectangle, MousePointerMode.Freeform, MousePointerMode.xRange, MousePointerMode.yRange
                    ' Check validity of the current gate.
                    If _currentSelectionStatus = SelectionStatus.Active Then
                        ' Releasing a drag finishes a rectangle, freeform or range gate.
                        SignalNewGate()
                        _currentSelectionStatus = SelectionStatus.Inactive
                    End If
                    Return True
                Case MousePointerMode.MoveGate
                    ' Commit gate.
                    Return _gateMover.OnMouseUpEvent(sender, e)
                Case Else
                    Return False
            End Select
        End If
    End Function

    ''' <summary>
    ''' Zoom mode: left drag zooms and middle drag pans.
    ''' </summary>
    Private Sub ZoomMode()
        dotPlotPane.ZoomButtons = System.Windows.Forms.MouseButtons.Left
        dotPlotPane.ZoomModifierKeys = System.Windows.Forms.Keys.None
        dotPlotPane.PanModifierKeys = System.Windows.Forms.Keys.None
        dotPlotPane.PanButtons = System.Windows.Forms.MouseButtons.Middle
        dotPlotPane.PanButtons2 = Windows.Forms.MouseButtons.None
        dotPlotPane.SelectButtons = System.Windows.Forms.MouseButtons.Left
        dotPlotPane.LinkButtons = System.Windows.Forms.MouseButtons.Left

    End Sub

    ''' <summary>
    ''' Normal and gate modes: left drag pans and middle drag zooms. In gate modes the mouse
    ''' handlers return True, which tells ZedGraph the event is handled, so it does not pan.
    ''' </summary>
    Private Sub SelectionMode()
        dotPlotPane.ZoomButtons = MouseButtons.Middle
        dotPlotPane.ZoomModifierKeys = Keys.None
        dotPlotPane.SelectButtons = MouseButtons.Left

        dotPlotPane.PanModifierKeys = Keys.None
        dotPlotPane.PanButtons = MouseButtons.Left
        dotPlotPane.LinkButtons = MouseButtons.Left
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip selector tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbSelectorTool_Click(sender As Object, e As EventArgs) Handles ToolStripButtonNormalMouseMode.Click
        UpdateTslCheckStateButtons(sender)
        ' UpdateTslCheckStateButtons checks no button when sender is Nothing, as in the calls from
        ' SignalNewGate and the move operations. The Normal button is therefore checked here
        ' explicitly.
        Me.ToolStripButtonNormalMouseMode.CheckState = CheckState.Checked

        ' Unchecked when toolbar buttons are pressed, handles states.
        _currentMouseMode = MousePointerMode.Normal
        dotPlotPane.CustomCursor = Cursors.Hand
        If _gateBuilder IsNot Nothing Then
            _gateBuilder.Dispose()
        End If
        _gateBuilder = Nothing
        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        ' FinishGateMoveOperation calls back into this method. It clears _gateMover first, so the
        ' nested call skips this branch.
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        SelectionMode()
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip zoom tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonZoomMode_Click(sender As Object, e As EventArgs) Handles ToolStripButtonZoomMode.Click
        UpdateTslCheckStateButtons(sender)
        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        _currentMouseMode = MousePointerMode.Zoom
        If _zoomCursor Is Nothing Then
            _zoomIcon = My.Resources.zoom_icon
            _zoomCursor = New Cursor(_zoomIcon.Handle)
        End If
        dotPlotPane.CustomCursor = _zoomCursor

        ZoomMode()
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip rectangle selector select tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonRectangleMode_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRectangleMode.Click
        UpdateTslCheckStateButtons(sender)
        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        _currentMouseMode = MousePointerMode.Rectangle
        dotPlotPane.CustomCursor = Cursors.Cross

        SelectionMode()
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip Free Form selector tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonFreeFormMode_Click(sender As Object, e As EventArgs) Handles ToolStripButtonFreeFormMode.Click
        UpdateTslCheckStateButtons(sender)
        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        SelectionMode()
        dotPlotPane.CustomCursor = Cursors.Cross
        _currentMouseMode = MousePointerMode.Freeform
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip polygon selector tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonPolygonMode_Click(sender As Object, e As EventArgs) Handles ToolStripButtonPolygonMode.Click
        UpdateTslCheckStateButtons(sender)

        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        SelectionMode()
        dotPlotPane.CustomCursor = Cursors.Cross
        _currentMouseMode = MousePointerMode.Polygon
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip X-range selector tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonRangeXMode_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRangeXMode.Click
        UpdateTslCheckStateButtons(sender)
        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        SelectionMode()
        dotPlotPane.CustomCursor = Cursors.Cross
        _currentMouseMode = MousePointerMode.xRange
    End Sub

    ''' <summary>
    ''' Handles activation of the toolstrip Y-range selector tool
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ToolStripButtonRangeYMode_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRangeYMode.Click
        UpdateTslCheckStateButtons(sender)

        If _currentSelectionStatus = SelectionStatus.Active Then
            cancelSelectionOperation()
        End If
        If _gateMover IsNot Nothing Then
            FinishGateMoveOperation()
        End If
        SelectionMode()
        dotPlotPane.CustomCursor = Cursors.Cross
        _currentMouseMode = MousePointerMode.yRange
    End Sub

    Private Sub UpdateTslCheckStateButtons(sender As Object)
        ToolStripButtonRectangleMode.CheckState = CheckState.Unchecked
        ToolStripButtonFreeFormMode.CheckState = CheckState.Unchecked
        ToolStripButtonPolygonMode.CheckState = CheckState.Unchecked
        ToolStripButtonRangeXMode.CheckState = CheckState.Unchecked
        ToolStripButtonRangeYMode.CheckState = CheckState.Unchecked
        ToolStripButtonNormalMouseMode.CheckState = CheckState.Unchecked
        ToolStripButtonZoomMode.CheckState = CheckState.Unchecked
        tsbMoveGate.CheckState = CheckState.Unchecked
        ' Only enable a single mode button state
        Dim s As ToolStripButton = DirectCast(sender, ToolStripButton)
        ' DirectCast of Nothing gives Nothing, so calls without a sender only uncheck all buttons.
        ' Any sender passed in must be a ToolStripButton.
        If s IsNot Nothing Then s.CheckState = CheckState.Checked
    End Sub

    Private Sub tsbClearGate_Click(sender As Object, e As EventArgs) Handles tsbClearGate.Click
        ' An unsaved move is dropped before the gate is removed.
        If _gateMover IsNot Nothing Then
            CancelGateMoveOperation()
        End If
        clearCurrentGate()
    End Sub

    Private Sub dotPlotPane_Leave(sender As Object, e As EventArgs) Handles dotPlotPane.Leave
        ' Same Boolean conversion: only modes other than Normal cancel an active selection when
        ' focus leaves.
        If _currentMouseMode Then
            ' DotPlotPane leaving, cancel selection if active.
            If _currentSelectionStatus = SelectionStatus.Active Then
                cancelSelectionOperation()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Move Gate
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbMoveGate_Click(sender As Object, e As EventArgs) Handles tsbMoveGate.Click
        ' A second click commits the move: tsbSelectorTool_Click calls FinishGateMoveOperation,
        ' which raises updateGateDefinition.
        If Not _gateMover Is Nothing Then
            ' Cancel and finish the ongoing move
            tsbSelectorTool_Click(Me.ToolStripButtonNormalMouseMode, Nothing)
        Else
            ' Start a new move
            UpdateTslCheckStateButtons(sender)

            If _currentSelectionStatus = SelectionStatus.Active Then cancelSelectionOperation()
            _currentMouseMode = MousePointerMode.MoveGate
            StartGateMoveOperation()
            dotPlotPane.Invalidate()
        End If
        SelectionMode()
    End Sub

    ''' <summary>
    ''' Called by parent, update gate move UI.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ActiveSetChanged()
        _log.Debug("ActiveSetChanged()")
        Dim activeSet = _workfile.SelectedSet
        If activeSet IsNot Nothing AndAlso activeSet.type = cytoSetType.GateBasedSet Then
            Dim activeGateSet As gateBasedSet = activeSet
            Dim gatecnt As Integer = activeGateSet.allGates.Count
            ' Show move gate button if active gateset has a gate in this viewport
            Dim hasGateInViewPort As Boolean = False
            For i = 0 To gatecnt - 1
                Dim gate As Gate = activeGateSet.allGates(i)
                If gate.HasAxis(xAxis, yAxis) Then
                    hasGateInViewport = True
                    Exit For
                End If
            Next
            tsbMoveGate.Enabled = hasGateInViewport
        Else
            tsbMoveGate.Enabled = False
        End If
        ' If displayed gate was move-active but another set was selected, reset move-active state.
        If _currentMouseMode = MousePointerMode.MoveGate Then
            ' The mode goes back to Normal before finishing. FinishGateMoveOperation needs the
            ' mover that was created when MoveGate mode was entered.
            _currentMouseMode = MousePointerMode.Normal
            tsbMoveGate.Checked = False
            FinishGateMoveOperation()
        End If
    End Sub

    Private Sub StartGateMoveOperation()
        ' The set is stored so that the moved gate goes back to the set it came from, even if the
        ' selection changes meanwhile.
        _gateMoverSet = _workfile.SelectedSet
        Dim bs As gateBasedSet = _gateMoverSet
        ' The selected set must be a gateBasedSet with a gate on these axes. The move button is
        ' only enabled in that case (ActiveSetChanged and the paint handler).
        Dim gate As IGate = bs.findGate(xAxis, yAxis)

        _gateMover = GateMover.Create(gate, xAxis, yAxis, dotPlotPane, bs.colorOfSet, LayoutSettings.GateAlpha)
        tsbMoveGate.Text = "Finish"
    End Sub
    Private Sub FinishGateMoveOperation()
        Dim mover As GateMover = _gateMover, gateset As CytoSet = _gateMoverSet
        ' The fields are cleared before the nested tsbSelectorTool_Click, which would otherwise
        ' call this method again.
        _gateMover = Nothing
        _gateMoverSet = Nothing

        Dim gate As Gate = mover.GetGate
        mover.Dispose()
        tsbSelectorTool_Click(Nothing, Nothing) ' Notify editor that gate is done. Ok to do nested in dispose.
        tsbMoveGate.Text = "Move"

        RaiseEvent updateGateDefinition(gateset, gate)
    End Sub
    Private Sub CancelGateMoveOperation()
        _log.Debug("CancelGateMoveOperation()")
        Dim mover = _gateMover
        ' Same ordering as FinishGateMoveOperation. No event is raised, so the set keeps its
        ' stored gate.
        _gateMover = Nothing
        mover.Dispose()

        tsbSelectorTool_Click(Nothing, Nothing)
        Me.dotPlotPane.Invalidate()
    End Sub
    ''' <summary>
    ''' Handles activation of the density mode
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub showDensityToolStripMenuItem_Click(sender As Object, e As EventArgs)
        plot()
        dotPlotPane.Invalidate()
    End Sub

    ''' <summary>
    ''' Whether the user has fixed the ranges is taken from the range pane's visibility.
    ''' </summary>
    Private Sub setScales()
        If Me.AxisRangePane.Visible Then
            With Me.dotPlotPane.GraphPane
                .XAxis.Scale.MinAuto = False
                .XAxis.Scale.MaxAuto = False
                .YAxis.Scale.MinAuto = False
                .YAxis.Scale.MaxAuto = False
            End With

        Else
            With Me.dotPlotPane.GraphPane
                .XAxis.Scale.MinAuto = True
                .XAxis.Scale.MaxAuto = True
                .YAxis.Scale.MinAuto = True
                .YAxis.Scale.MaxAuto = True
            End With
        End If
    End Sub
    Private Sub ToolStripButtonZoomToFit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonZoomToFit.Click
        setScales()
        dotPlotPane.GraphPane.AxisChange()
        dotPlotPane.Refresh()
    End Sub

#End Region 'MouseModeManaging

#Region "IGraphControls"
    Public ReadOnly Property Definition As SolraVik.PlotSettings.DotPlotDefinition
        Get
            ' A new definition object is created on every read.
            Return New SolraVik.PlotSettings.DotPlotDefinition(xAxis, yAxis)
        End Get
    End Property

    ''' <summary>
    ''' Replot the graph, to be implemented in subclasses, default does replot()
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub rePlot()
        plot()
        Me.Invalidate()
    End Sub


#End Region

End Class
