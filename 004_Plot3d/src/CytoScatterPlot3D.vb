' Lets the user pick a channel and a parameter for each of three axes from six toolbar dropdowns,
' and plots particles as log10 points in the embedded 3D scatter plot. Init fills the dropdowns
' and checks the items stored in My.Settings. After that, updateButton2Settings and SetAxis keep
' the checked items and My.Settings in step, and createDots reads the axis choice from
' My.Settings. Calculate stores the particle array, which AxisChange reuses to redraw after a menu
' click or SetAxis. When Sets is assigned, the visible sets are drawn instead of the particles.
' Init must run first, because most members read _cytoSettings.
Imports OpenTK
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel

Public Class CytoScatterPlot3D
    ''' <summary>
    ''' Per-set shift in log10 units, added to all three coordinates so that sets sharing a particle
    ''' do not draw exactly on top of each other; the third visible set is shifted by 2 * 0.001 =
    ''' 0.002.
    ''' </summary>
    Private Const SET_OFFSET As Double = 0.001
    Private _cytoSettings As SolraVik.CytoSettings.SolraVikSetting

    ''' <summary>
    ''' Last array passed to Calculate; AxisChange redraws from it when the axis selection changes.
    ''' </summary>
    Private _particles As SolraVik.Data.ParticleHandling.Particle()
    ''' <summary>
    ''' When not Nothing, createDots draws only the visible sets and ignores any particle array it
    ''' is given.
    ''' </summary>
    Private _sets As SolraVik.Data.Analysis.SetsList

    ''' <summary>
    ''' Raised after a menu item click, once settings are updated and the plot has been redrawn.
    ''' </summary>
    Public Event updateDefinition()

    ''' <summary>
    ''' Stays Nothing until SelectParticle is called; while Nothing, PlotMarker draws nothing.
    ''' </summary>
    Private _selectedParticle As Particle

    Public Property Sets As SetsList
        Get
            Return _sets
        End Get
        Set(value As SetsList)
            _sets = value
        End Set
    End Property

    ''' <summary>
    ''' The dropdown items are built in ChannelList order and ParameterNames order, so an item's
    ''' position is the index stored in My.Settings and later used to index ChannelList and
    ''' ChannelData. Items show the channel Description, while the button text set later shows the
    ''' channel name.
    ''' </summary>
    Public Sub Init(cytoSettings As SolraVik.CytoSettings.SolraVikSetting, startWithRandomDots As Boolean)
        Me._cytoSettings = cytoSettings


        'Insert channel names in X,Y and Z channel
        ButtonChannelX.DropDownItems.Clear()
        For i = 0 To _cytoSettings.ChannelList.Count - 1
            Dim mi As New ToolStripMenuItem(_cytoSettings.ChannelList(i).ChannelInfo.Description)

            AddHandler mi.Click, AddressOf Me.checkchange_handle
            mi.CheckOnClick = True
            mi.ForeColor = _cytoSettings.ChannelList(i).ChannelInfo.color

            ButtonChannelX.DropDownItems.Add(mi)


            ' Pre-checks the item saved from an earlier session; if the saved index is out of
            ' range, nothing is checked and the lookups fall back to index 0.
            If i = My.Settings.ChannelX Then
                mi.Checked = True
            End If

        Next

        ButtonChannelY.DropDownItems.Clear()
        For i = 0 To _cytoSettings.ChannelList.Count - 1
            Dim mi As New ToolStripMenuItem(_cytoSettings.ChannelList(i).ChannelInfo.Description)

            AddHandler mi.Click, AddressOf Me.checkchange_handle
            mi.CheckOnClick = True
            mi.ForeColor = _cytoSettings.ChannelList(i).ChannelInfo.color
            ButtonChannelY.DropDownItems.Add(mi)


            If i = My.Settings.ChannelY Then
                mi.Checked = True
            End If

        Next

        ButtonChannelZ.DropDownItems.Clear()
        For i = 0 To _cytoSettings.ChannelList.Count - 1
            Dim mi As New ToolStripMenuItem(_cytoSettings.ChannelList(i).ChannelInfo.Description)

            AddHandler mi.Click, AddressOf Me.checkchange_handle
            mi.CheckOnClick = True
            mi.ForeColor = _cytoSettings.ChannelList(i).ChannelInfo.color
            ButtonChannelZ.DropDownItems.Add(mi)


            If i = My.Settings.ChannelZ Then
                mi.Checked = True
            End If

        Next


        'insert parameter names in X, Y and Z parameter
        ButtonParX.DropDownItems.Clear()
        For i = 0 To ChannelData.ParameterNames.Length - 1
            Dim mi As New ToolStripMenuItem(ChannelData.ParameterNames(i))
            AddHandler mi.Click, AddressOf Me.checkchange_handle
            mi.CheckOnClick = True
            ButtonParX.DropDownItems.Add(mi)

            If i = My.Settings.ParX Then
                mi.Checked = True
            End If
        Next

        ButtonParY.DropDownItems.Clear()
        For i = 0 To ChannelData.ParameterNames.Length - 1
            Dim mi As New ToolStripMenuItem(ChannelData.ParameterNames(i))
            AddHandler mi.Click, AddressOf Me.checkchange_handle
            mi.CheckOnClick = True
            ButtonParY.DropDownItems.Add(mi)

            If i = My.Settings.ParY Then
                mi.Checked = True
            End If
        Next

        ButtonParZ.DropDownItems.Clear()
        For i = 0 To ChannelData.ParameterNames.Length - 1
            Dim mi As New ToolStripMenuItem(ChannelData.ParameterNames(i))
            AddHandler mi.Click, AddressOf Me.checkchange_handle
            mi.CheckOnClick = True
            ButtonParZ.DropDownItems.Add(mi)

            If i = My.Settings.ParZ Then
                mi.Checked = True
            End If
        Next


        ' Runs after the dropdowns are filled, because updateButton2Settings reads their checked
        ' state back into My.Settings and sets the button captions.
        ScatterPlot3D1.init(True, 10, startWithRandomDots)

        UpdateLabels()
        updateButton2Settings()
    End Sub

    Public Property ShowClearButton As Boolean
        Get
            Return Me.ToolStripButtonClearPlot.Visible
        End Get
        Set(value As Boolean)
            Me.ToolStripButtonClearPlot.Visible = value
        End Set
    End Property

    'Any toolbar button click event calls this function
    Private Sub checkchange_handle(sender As System.Windows.Forms.ToolStripMenuItem, e As System.EventArgs)

        ' Settings must be read from the checks first, because AxisChange and createDots use
        ' My.Settings rather than the menu items.
        updateButton2Settings()
        AxisChange()
        RaiseEvent updateDefinition()


    End Sub

    'Start new calculation, save new settings
    Private Sub AxisChange()
        ' Calculate replaces the dots from _particles, so the redraw uses the new axes; settings
        ' are saved only after the redraw.
        ScatterPlot3D1.clearDots()
        Calculate(_particles)
        PlotMarker()
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Scans as many items as ChannelList has, so the dropdown must hold one item per channel.
    ''' Returns the first checked index, or 0 when none is checked.
    ''' </summary>
    Private Function Button_getCheckChannelClickedIndex(ByVal Bu As ToolStripDropDownButton) As Integer
        Dim i As Integer
        For i = 0 To _cytoSettings.ChannelList.Count - 1
            If CType(Bu.DropDownItems(i), ToolStripMenuItem).Checked Then
                Return i
            End If
        Next
        Return 0
    End Function

    Private Function Button_getCheckParameterClickedIndex(ByVal Bu As ToolStripDropDownButton) As Integer
        Dim i As Integer
        For i = 0 To Bu.DropDownItems.Count - 1
            If CType(Bu.DropDownItems(i), ToolStripMenuItem).Checked Then
                Return i
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Shared by all six dropdowns. Clears every check in the dropdown that was clicked and relies
    ''' on the item's CheckOnClick to leave one selection. If that selection ends up unchecked, the
    ''' index lookups return 0.
    ''' </summary>
    Private Sub DropDownItemClicked(ByVal sender As System.Windows.Forms.ToolStripDropDownButton, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ButtonParZ.DropDownItemClicked, ButtonParY.DropDownItemClicked, ButtonParX.DropDownItemClicked, ButtonChannelZ.DropDownItemClicked, ButtonChannelY.DropDownItemClicked, ButtonChannelX.DropDownItemClicked
        Dim i As Integer
        Dim clickedItem As ToolStripMenuItem

        For i = 0 To CType(sender.DropDownItems.Count - 1, Integer)
            clickedItem = CType(sender.DropDownItems.Item(i), ToolStripMenuItem)
            If clickedItem.Checked = True Then
                clickedItem.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Goes through createDots, so when Sets is assigned the given particles are ignored and the
    ''' set dots are sent instead.
    ''' </summary>
    Public Sub AddRealtimeDots(ByVal p() As SolraVik.Data.ParticleHandling.Particle)
        ScatterPlot3D1.addRealtimeDots(createDots(p))
    End Sub

    Public Sub Calculate(p() As Particle)

        ' Kept so that a later axis change can recompute without the caller passing the particles
        ' again.
        _particles = p
        updateButton2Settings()
        UpdateLabels()
        PlotMarker()
        ScatterPlot3D1.setDots(createDots(p))
    End Sub

    Private Sub updateButton2Settings()
        'load setting from buttons
        My.Settings.ChannelX = Button_getCheckChannelClickedIndex(ButtonChannelX)
        My.Settings.ChannelY = Button_getCheckChannelClickedIndex(ButtonChannelY)
        My.Settings.ChannelZ = Button_getCheckChannelClickedIndex(ButtonChannelZ)
        My.Settings.ParX = Button_getCheckParameterClickedIndex(ButtonParX)
        My.Settings.ParY = Button_getCheckParameterClickedIndex(ButtonParY)
        My.Settings.ParZ = Button_getCheckParameterClickedIndex(ButtonParZ)

        'and show on screen
        ButtonChannelX.Text = _cytoSettings.ChannelList(My.Settings.ChannelX).ChannelInfo.name
        ' Captions index ChannelList and ParameterNames with the values just stored, so they
        ' always describe the current My.Settings.
        ButtonParX.Text = ChannelData.ParameterNames(My.Settings.ParX)
        ButtonChannelY.Text = _cytoSettings.ChannelList(My.Settings.ChannelY).ChannelInfo.name
        ButtonParY.Text = ChannelData.ParameterNames(My.Settings.ParY)
        ButtonChannelZ.Text = _cytoSettings.ChannelList(My.Settings.ChannelZ).ChannelInfo.name
        ButtonParZ.Text = ChannelData.ParameterNames(My.Settings.ParZ)

    End Sub




    ''' <summary>
    ''' This particle will be shown when PlotMarker is executed
    ''' </summary>
    ''' <param name="p"></param>
    Public Sub SelectParticle(p As Particle)
        _selectedParticle = p
    End Sub

    ''' <summary>
    ''' Plots a marker at the position of the selected particle
    ''' </summary>
    Public Sub PlotMarker()
        ' Takes the log10 of the raw axis value, the same scale the dots use, though without any
        ' set offset.
        If _selectedParticle Is Nothing Then Return
        Dim p1 As Point3D


        p1.x = Math.Log10(_selectedParticle.getDataForAxis(XAxis))
        p1.y = Math.Log10(_selectedParticle.getDataForAxis(YAxis))
        p1.z = Math.Log10(_selectedParticle.getDataForAxis(ZAxis))

        ScatterPlot3D1.DrawMarker(p1)
    End Sub


    Public ReadOnly Property XAxis As SolraVik.Data.Analysis.SingleAxis
        Get
            ' ch and p start at 0, so an axis with no checked item falls back to the first channel
            ' or parameter, the same fallback as the Button_get functions.
            Dim ch, p As Integer
            For i As Integer = 0 To _cytoSettings.ChannelList.Count - 1
                If CType(ButtonChannelX.DropDownItems(i), ToolStripMenuItem).Checked Then
                    ch = i
                    Exit For
                End If
            Next
            For i As Integer = 0 To ButtonParX.DropDownItems.Count - 1
                If CType(ButtonParX.DropDownItems(i), ToolStripMenuItem).Checked Then
                    p = i
                    Exit For
                End If
            Next
            Return New SingleAxis(_cytoSettings.ChannelList(ch), p, _cytoSettings)
        End Get
    End Property
    Public ReadOnly Property YAxis As SolraVik.Data.Analysis.SingleAxis
        Get
            Dim ch, p As Integer
            For i As Integer = 0 To _cytoSettings.ChannelList.Count - 1
                If CType(ButtonChannelY.DropDownItems(i), ToolStripMenuItem).Checked Then
                    ch = i
                    Exit For
                End If
            Next
            For i As Integer = 0 To ButtonParY.DropDownItems.Count - 1
                If CType(ButtonParY.DropDownItems(i), ToolStripMenuItem).Checked Then
                    p = i
                    Exit For
                End If
            Next

            Return New SingleAxis(_cytoSettings.ChannelList(ch), p, _cytoSettings)
        End Get
    End Property
    Public ReadOnly Property ZAxis As SolraVik.Data.Analysis.SingleAxis
        Get
            Dim ch, p As Integer
            For i As Integer = 0 To _cytoSettings.ChannelList.Count - 1
                If CType(ButtonChannelZ.DropDownItems(i), ToolStripMenuItem).Checked Then
                    ch = i
                    Exit For
                End If
            Next
            For i As Integer = 0 To ButtonParZ.DropDownItems.Count - 1
                If CType(ButtonParZ.DropDownItems(i), ToolStripMenuItem).Checked Then
                    p = i
                    Exit For
                End If
            Next

            Return New SingleAxis(_cytoSettings.ChannelList(ch), p, _cytoSettings)
        End Get
    End Property

    ''' <summary>
    ''' Checks only the item at selectedIdx and unchecks the rest; an out-of-range index leaves
    ''' nothing checked.
    ''' </summary>
    Private Sub UpdateChannelSelectionDropDown(selectedIdx As Integer, bu As ToolStripDropDownButton)
        For idx As Integer = 0 To bu.DropDownItems.Count - 1
            CType(bu.DropDownItems(idx), ToolStripMenuItem).Checked = (idx = selectedIdx)
        Next
    End Sub

    Private Sub UpdateParameterSelectionDropDown(selectedIdx As Integer, bu As ToolStripDropDownButton)
        For idx As Integer = 0 To bu.DropDownItems.Count - 1
            CType(bu.DropDownItems(idx), ToolStripMenuItem).Checked = (idx = selectedIdx)
        Next
    End Sub

    Public Sub SetAxis(xAxis As SingleAxis, yAxis As SingleAxis, zAxis As SingleAxis)
        ' Uses Channel.ID as the dropdown position, so each ID must equal the channel's index in
        ' ChannelList.
        My.Settings.ChannelX = xAxis.Channel.ID
        My.Settings.ChannelY = yAxis.Channel.ID
        My.Settings.ChannelZ = zAxis.Channel.ID
        ' Update user interface
        UpdateChannelSelectionDropDown(My.Settings.ChannelX, ButtonChannelX)
        UpdateChannelSelectionDropDown(My.Settings.ChannelY, ButtonChannelY)
        UpdateChannelSelectionDropDown(My.Settings.ChannelZ, ButtonChannelZ)


        My.Settings.ParX = xAxis.Parameter
        My.Settings.ParY = yAxis.Parameter
        My.Settings.ParZ = zAxis.Parameter
        UpdateParameterSelectionDropDown(My.Settings.ParX, ButtonParX)
        UpdateParameterSelectionDropDown(My.Settings.ParY, ButtonParY)
        UpdateParameterSelectionDropDown(My.Settings.ParZ, ButtonParZ)

        ButtonChannelX.Text = xAxis.Channel.ChannelInfo.name
        ButtonParX.Text = ChannelData.ParameterNames(xAxis.Parameter)
        ButtonChannelY.Text = yAxis.Channel.ChannelInfo.name
        ButtonParY.Text = ChannelData.ParameterNames(yAxis.Parameter)
        ButtonChannelZ.Text = zAxis.Channel.ChannelInfo.name
        ButtonParZ.Text = ChannelData.ParameterNames(zAxis.Parameter)

        ' Checks are set before this call, so updateButton2Settings inside Calculate reads back
        ' the same indices that were just stored.
        AxisChange()
    End Sub

    Private Sub UpdateLabels()
        ScatterPlot3D1.xAxisLabel = "X"
        ScatterPlot3D1.yAxisLabel = "Y "
        ScatterPlot3D1.zAxisLabel = "Z"
    End Sub

    Public Sub ClearDots()
        ScatterPlot3D1.clearDots()
    End Sub

    'Convert particles data to points to be plotted
    Public Function createDots(parts As Particle()) As Point3D()
        Dim i As Integer

        ' Each visible set adds one dot per particle in it, so a particle in two visible sets is
        ' drawn twice, once per set offset. Hidden sets do not advance setCounter, so offsets stay
        ' contiguous.
        If Not _sets Is Nothing Then
            'Use data from sets
            Dim pointList As New List(Of Point3D)

            Dim setCounter As Integer = 0
            For Each s In _sets
                'Only process visible sets
                If s.Visible Then
                    addSet(s, SET_OFFSET * setCounter, pointList)
                    setCounter = setCounter + 1
                End If
            Next

            Return pointList.ToArray
        End If

        'If no sets are defined check if a particle cloud is present
        'Plot list of particles into dots and return

        If Not parts Is Nothing Then
            ' A zero-length array gives an empty result; Nothing for both _sets and parts returns
            ' Nothing.
            Dim data(0 To parts.Length - 1) As Point3D
            For i = 0 To parts.Length - 1
                If Not Sets Is Nothing Then
                    data(i).Color = Color.FromArgb(40, Color.Blue)
                Else
                    data(i).Color = Color.FromArgb(40, Color.Blue)
                End If
                ' Math.Log10 returns negative infinity for 0 and NaN for negative values, and
                ' those reach the plot unchanged.
                data(i).x = Math.Log10(parts(i).ChannelData(My.Settings.ChannelX).Parameter(My.Settings.ParX))
                data(i).y = Math.Log10(parts(i).ChannelData(My.Settings.ChannelY).Parameter(My.Settings.ParY))
                data(i).z = Math.Log10(parts(i).ChannelData(My.Settings.ChannelZ).Parameter(My.Settings.ParZ))
            Next
            Return data
        End If
        Return Nothing
    End Function
    Private Sub addSet(selSet As SolraVik.Data.Analysis.CytoSet, offset As Double, points As List(Of Point3D))
        ' Go through the selected particles
        For Each sp In selSet.Particles
            Dim newDot As Point3D
            ' Alpha 50 over the set colour, so dense overlapping regions appear darker.
            newDot.Color = Color.FromArgb(50, selSet.colorOfSet)
            newDot.x = Math.Log10(sp.ChannelData(My.Settings.ChannelX).Parameter(My.Settings.ParX)) + offset
            newDot.y = Math.Log10(sp.ChannelData(My.Settings.ChannelY).Parameter(My.Settings.ParY)) + offset
            newDot.z = Math.Log10(sp.ChannelData(My.Settings.ChannelZ).Parameter(My.Settings.ParZ)) + offset
            points.Add(newDot)
        Next
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButtonClearPlot.Click
        ScatterPlot3D1.clearDots()
    End Sub
    ''' <summary>
    ''' Replaces the plot control with a new one in the same cell (column 0, row 1). The new plot
    ''' starts empty: dots come back only on the next Calculate or AddRealtimeDots, and the marker
    ''' only on PlotMarker.
    ''' </summary>
    Public Sub ReInit()
        'for undock/dock. 
        TableLayoutPanel1.Controls.Remove(ScatterPlot3D1)
        ScatterPlot3D1.Dispose()
        ScatterPlot3D1 = New ScatterPlot3D()
        ScatterPlot3D1.Dock = DockStyle.Fill
        ScatterPlot3D1.Name = "ScatterPlot3D1"
        TableLayoutPanel1.Controls.Add(ScatterPlot3D1, 0, 1)
        ScatterPlot3D1.init(True, 10, False)

    End Sub

    Public Event UndockRequested()
    Public Event DockRequested()

    Private Sub tsbDockUndock_Click(sender As Object, e As EventArgs) Handles tsbDockUndock.Click
        ' An unset Tag compares equal to False, so the first click requests undocking, and later
        ' clicks alternate between the two events.
        If tsbDockUndock.Tag = False Then
            tsbDockUndock.Tag = True
            RaiseEvent UndockRequested()
        Else
            tsbDockUndock.Tag = False
            RaiseEvent DockRequested()

        End If

    End Sub
End Class
