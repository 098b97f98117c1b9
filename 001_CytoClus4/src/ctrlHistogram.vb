' A WinForms user control that uses ZedGraph to draw a histogram of one axis value over the
' particles of every set in a work file, with a grid beside it listing each visible set's mean and
' standard deviation. initialize stores the work file and plot definition. plot then computes one
' bin range from the selected set, bins every set into HistogramData objects held in _histData,
' and draws them. Changes to the definition, the axis or the toolbar buttons lead back to
' RePlot(True), which rebuilds the data. Layout changes on the shared settings object redraw every
' subscribed control. The statistics grid, CSV export and axis reset all read the cached _histData
' and the stored range.
Imports ZedGraph
Imports System.ComponentModel
Imports SolraVik
Imports SolraVik.CytoSettings

Public Class ctrlHistogram

    ''' <summary>
    ''' The work file whose Sets and SelectedSet feed every calculation; plot reads it, so it has to
    ''' be assigned before the first plot.
    ''' </summary>
    Private _workfile As WorkFile

#Region "Save graph image"
    ''' <summary>
    ''' One layout settings object shared by every instance of this control and passed to the image
    ''' export dialog; its PropertyChanged is forwarded through the shared LayoutSettingsChanged
    ''' event so all open histograms restyle together.
    ''' </summary>
    Private Shared WithEvents _dotplotLayoutSettings As New HistogramGraphProps


#End Region ' Save grap Image

    ' histogram related stuff
    Dim _rangeMin, _rangeMax As Single  ' These values will be calculated from the data, minimum and maximum values found in the test
    '     can also be set according to three sigma interval (means value+-3*stddev)

    Private _singleAxis As Data.Analysis.SingleAxis
    ''' <summary>
    ''' _singleAxis and _ratioAxis are filled by UpdateAxisType from the definition's axis, and
    ''' _axisIsRatio tells the channel and parameter handlers which one to rebuild.
    ''' </summary>
    Private _ratioAxis As Data.Analysis.RatioAxis
    Private _axisIsRatio As Boolean

    ''' <summary>
    ''' WithEvents lets settingsChangedHandler receive the definition's settingsChanged event and
    ''' trigger a full recalculation.
    ''' </summary>
    Private WithEvents _definition As PlotSettings.HistPlotDefinition


    ''' <summary>
    ''' When True, plot skips the range and binning step and redraws from the cached _histData;
    ''' RePlot sets it from its argument.
    ''' </summary>
    Private _histogramDataUptodate As Boolean = False

    ''' <summary>
    ''' One HistogramData per entry of _workfile.Sets, in the same order, so index i here matches
    ''' Sets(i) in plot, setStatGrid and the CSV export.
    ''' </summary>
    Private _histData As New List(Of HistogramData)
    Public Enum HistogramMode
        Normal
        Preview
    End Enum

    ''' <summary>
    ''' Read by setLayout to choose the panel layout, so it is set before setLayout runs.
    ''' </summary>
    Private _mode As HistogramMode

    Private indexes As Object
    ''' <summary>
    ''' Order matters here: the definition must exist before UpdateAxisType and setLayout read it.
    ''' The Checked assignments only mirror the definition and do not raise the buttons' Click
    ''' handlers.
    ''' </summary>
    Public Sub initialize(ByVal w As WorkFile, ByVal def As PlotSettings.HistPlotDefinition, ByVal mode As HistogramMode)

        _mode = mode
        ' A new definition is built from def, and toolbar changes in this control go to this
        ' object, whose events this control handles through WithEvents.
        _definition = New PlotSettings.HistPlotDefinition(def)

        UpdateAxisType()

        setLayout()

        _workfile = w

        btn3Sig.Checked = _definition.ThreeSigmaRange
        btnLogscale.Checked = _definition.LogScale
        btnOverlayNorm.Checked = _definition.OverlayNormalDistribution
        tsbCumulMode.Checked = _definition.CumulativeMode

        ' Setting the text raises TextChanged, which parses it back into NumberOfBins and can lead
        ' to a replot; _workfile is already assigned by this point, so that replot can read it.
        tsbNumberOfBins.Text = _definition.NumberOfBins

        ' Subscribes this instance to the shared layout event; handleLayoutSettingsChanged checks
        ' IsDisposed because the subscription lives on a shared event.
        AddHandler LayoutSettingsChanged, AddressOf handleLayoutSettingsChanged

        plot()

        ' The splitter is sized after plot has filled the statistics grid, because the panel
        ' height depends on the row count.
        fitStatisticsPanel()

    End Sub

    Shared ReadOnly Property mySettings() As HistogramGraphProps
        Get
            Return _dotplotLayoutSettings
        End Get
    End Property

    ''' <summary>
    ''' Any settings change on the definition forces a full recalculation of range and bins.
    ''' </summary>
    Private Sub settingsChangedHandler() Handles _definition.settingsChanged
        RePlot(True)
    End Sub

    ''' <summary>
    ''' Passing True clears the up-to-date flag so plot rebuilds _histData; passing False keeps the
    ''' cached bins and only redraws the curves.
    ''' </summary>
    Public Sub RePlot(ByRef reCalculateData As Boolean)
        _histogramDataUptodate = Not reCalculateData
        plot()
    End Sub

    ''' <summary>
    ''' TryCast leaves a field Nothing when the axis is of the other type.
    ''' </summary>
    Private Sub UpdateAxisType()
        _singleAxis = TryCast(_definition.Axis, Data.Analysis.SingleAxis)
        _ratioAxis = TryCast(_definition.Axis, Data.Analysis.RatioAxis)
        _axisIsRatio = _ratioAxis IsNot Nothing
    End Sub

    Public Property Axis() As Data.Analysis.Axis
        Get
            Return _definition.Axis
        End Get
        Set(ByVal value As Data.Analysis.Axis)
            ' The cached axis casts are refreshed before replotting, because the combo handlers
            ' read _singleAxis or _ratioAxis to build the next axis.
            _definition.Axis = value
            UpdateAxisType()
            RePlot(True)
        End Set
    End Property

    ''' <summary>
    ''' Builds a new axis that swaps in the chosen channel and keeps every other part of the current
    ''' axis; on a ratio axis this is the numerator's channel. Assigning Axis triggers the
    ''' recalculation.
    ''' </summary>
    Private Sub cmbChannel_ChannelSelected(ByRef channel As ChannelWrapper)
        If _axisIsRatio Then
            Axis = New Data.Analysis.RatioAxis(channel, _ratioAxis.AxisNumerator.Parameter, _ratioAxis.AxisDenominator.Channel, _ratioAxis.AxisDenominator.Parameter, _ratioAxis.CytoSettings)
        Else
            Axis = New Data.Analysis.SingleAxis(channel, _singleAxis.Parameter, _singleAxis.CytoSettings)
        End If
    End Sub

    ''' <summary>
    ''' Acts on ratio axes only, replacing the denominator channel; with a single axis the call does
    ''' nothing.
    ''' </summary>
    Private Sub cmbChannel2_ChannelSelected(ByRef channel As ChannelWrapper)
        If _axisIsRatio Then
            Axis = New Data.Analysis.RatioAxis(_ratioAxis.AxisNumerator.Channel, _ratioAxis.AxisNumerator.Parameter, channel, _ratioAxis.AxisDenominator.Parameter, _ratioAxis.CytoSettings)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the parameter: the numerator parameter on a ratio axis, the sole parameter
    ''' on a single axis.
    ''' </summary>
    Private Sub cmbParameter_NewValue(ByRef parameter As Data.ParticleHandling.Channel.ChannelData.ParameterSelector)
        If _axisIsRatio Then
            Axis = New Data.Analysis.RatioAxis(_ratioAxis.AxisNumerator.Channel, parameter, _ratioAxis.AxisDenominator.Channel, _ratioAxis.AxisDenominator.Parameter, _ratioAxis.CytoSettings)
        Else
            Axis = New Data.Analysis.SingleAxis(_singleAxis.Channel, parameter, _singleAxis.CytoSettings)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the denominator parameter; ignored for single axes.
    ''' </summary>
    Private Sub cmbParameter2_NewValue(ByRef parameter As Data.ParticleHandling.Channel.ChannelData.ParameterSelector)
        If _axisIsRatio Then
            Axis = New Data.Analysis.RatioAxis(_ratioAxis.AxisNumerator.Channel, _ratioAxis.AxisNumerator.Parameter, _ratioAxis.AxisDenominator.Channel, parameter, _ratioAxis.CytoSettings)
        End If
    End Sub

    ''' <summary>
    ''' When the data are stale, computes the range from one set's particles and bins every set with
    ''' that single range, so all curves share bin edges, then refreshes the statistics. It redraws
    ''' the curves from _histData whether or not it recalculated.
    ''' </summary>
    Private Sub plot()
        Dim min As Single = Single.MaxValue
        Dim max As Single = Single.MinValue
        Dim av As Single = 0
        Dim std As Single = 0   ' standard deviation

        If Not _histogramDataUptodate Then
            ' calculate min max etc
            Dim particles = _workfile.SelectedSet.Particles

            ' If the selected set is empty, the first set in Sets that casts to DefaultSet
            ' supplies the particles for the range instead.
            If particles.Length = 0 Then
                'try to find another set with particles
                For i = 0 To _workfile.Sets.Count - 1
                    Dim [set] = TryCast(_workfile.Sets(i), Data.Analysis.DefaultSet)
                    If Not Object.Equals([set], Nothing) Then
                        particles = [set].Particles
                        Exit For
                    End If
                Next
            End If

            ' One pass accumulates the sum and sum of squares for mean and standard deviation, and
            ' tracks the maximum and the smallest positive value.
            For i = 0 To particles.Length - 1
                Dim val As Single = _definition.Axis.GetValue(particles(i))
                av += val
                std += val ^ 2
                If (val > max) Then
                    ' The max is stored one representable step above the largest value because
                    ' binning keeps only val < _rangeMax; without it, the largest particle would
                    ' fall outside the last bin in min/max mode.
                    max = NextUp(val)
                End If
                ' Zero and negative values never lower the minimum, so min stays positive for the
                ' log10 in rangeMinLog; if no value is positive, min stays at Single.MaxValue.
                If (val < min AndAlso val > 0) Then
                    min = val
                End If
            Next
            av /= particles.Length
            ' Population standard deviation as sqrt(mean of squares minus squared mean). Example:
            ' values 2, 4 and 6 give av 4, a mean of squares of 56/3 ≈ 18.67, a variance of about
            ' 2.67 and a std of about 1.63. Abs keeps a small negative difference from Single
            ' rounding from becoming NaN in Sqrt.
            std = Math.Sqrt(Math.Abs((std / particles.Length) - (av ^ 2)))


            ' Three-sigma range with the values above: 4 ± 4.9 gives 8.9 and -0.9, and the lower
            ' bound is clamped to 0. With std 0 (all values equal) the min/max range is used,
            ' since a zero-width range would give a zero bin interval.
            If _definition.ThreeSigmaRange And std > 0 Then
                _rangeMax = av + 3 * std
                _rangeMin = av - 3 * std
                _rangeMin = Math.Max(_rangeMin, 0)
            Else
                _rangeMax = max
                _rangeMin = min
            End If

            _histData.Clear()

            ' Every set is binned, visible or not, so _histData stays index-aligned with Sets.
            For i = 0 To _workfile.Sets.Count - 1
                _histData.Add(calculateHistogramForSet(_workfile.Sets(i)))
            Next
            setStatGrid()
            fitStatisticsPanel()
        End If

        ' Curves are rebuilt from scratch on every call, so nothing from the previous draw
        ' remains.
        histGraph.GraphPane.CurveList.Clear()

        ' Min keeps the index within both Sets and the cached _histData when the data were not
        ' recalculated. The selected set is drawn even when it is hidden.
        For i = 0 To Math.Min(_workfile.Sets.Count(), _histData.Count()) - 1
            If _workfile.Sets(i).Visible Or _workfile.Sets(i).ListID = _workfile.SelectedSet.ListID Then
                plotDataForSet(_histData(i), _workfile.Sets(i))
            End If
        Next

        ' reorder curves so that setE is first (first set is plotted on top of the others in the graph)
        reorderSets()

        ' AxisChange recomputes the scales after the curves changed; Invalidate queues the
        ' repaint.
        histGraph.AxisChange()
        histGraph.Invalidate()

        histGraph.GraphPane.XAxis.Title.Text = _definition.Axis.ToString

        setStatGrid()
    End Sub

    ' Returns the next representable Single above v.
    Private Shared Function NextUp(ByVal v As Single) As Single
        ' Works on the IEEE 754 bit pattern. For finite non-zero values, adding 1 to the integer
        ' bits of a positive number, or subtracting 1 from those of a negative one, moves to the
        ' adjacent Single higher on the number line. Zero jumps to Single.Epsilon, the smallest
        ' positive Single, and NaN and +Infinity return unchanged.
        If Single.IsNaN(v) OrElse Single.IsPositiveInfinity(v) Then Return v
        If v = 0 Then Return Single.Epsilon
        Dim bits As Integer = BitConverter.ToInt32(BitConverter.GetBytes(v), 0)
        bits += If(v > 0, 1, -1)
        Return BitConverter.ToSingle(BitConverter.GetBytes(bits), 0)
    End Function

    ''' <summary>
    ''' Lists one row per visible set with its name, mean and standard deviation from _histData, and
    ''' colours the ColorColumn cell with the set's colour; hidden sets get no row even when plot
    ''' draws them as the selected set.
    ''' </summary>
    Public Sub setStatGrid()
        gridStatistics.Rows.Clear()

        For i = 0 To Math.Min(_workfile.Sets.Count, _histData.Count) - 1
            If _workfile.Sets(i).Visible Then

                Dim index As Integer = gridStatistics.Rows.Add(" ", _workfile.Sets(i).Name, _histData(i).Mean, _histData(i).StandardDeviation)

                Dim row As DataGridViewRow = gridStatistics.Rows(index)
                Dim c As Color = _workfile.Sets(i).colorOfSet

                ' add set color
                With row.Cells("ColorColumn").Style
                    .BackColor = c
                    ' SelectionBackColor is set too, so a selected row still shows the set colour.
                    .SelectionBackColor = c
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counts one set's particles into bins over the stored range, in log10 space when LogScale is
    ''' on, and fills in the mean, standard deviation, mode and bin edges.
    ''' </summary>
    Private Function calculateHistogramForSet(ByRef selset As Data.Analysis.CytoSet) As HistogramData
        Dim histdata As New HistogramData
        ' VB array bounds are upper indexes, so Bins gets NumberOfBins+1 elements and Intervals
        ' NumberOfBins+2; for example, 128 bins give arrays of 129 and 130.
        histdata.Bins = New Single(_definition.NumberOfBins) {}
        histdata.Intervals = New Single(_definition.NumberOfBins + 1) {}

        Dim particles = selset.Particles

        If _definition.LogScale Then
            Dim mean As Single = 0
            Dim stddev As Single = 0
            Dim i As Integer = 0

            For j = 0 To particles.Count - 1
                Dim val As Single = particles(j).getDataForAxis(_definition.Axis)

                ' Log mode: with _rangeMin 0.5 and _rangeMax 8.9, rangeMinLog is -1 and
                ' rangeMaxLog is 1, so values from 0.1 up to but not including 10 are counted.
                If val >= 10 ^ rangeMinLog And val < 10 ^ rangeMaxLog Then

                    ' Example with 4 bins: Interval is (1 - -1)/4 = 0.5 decades. A value of 3 has
                    ' a log10 of 0.477, and (0.477 + 1)/0.5 = 2.95, so it lands in bin 2.
                    Dim index As Integer = CInt(Math.Floor((Math.Log10(val) - rangeMinLog) / Interval))
                    histdata.Bins(index) += 1
                    ' Mean and standard deviation use raw values of the particles inside the range
                    ' only, and i counts those particles for the division below.
                    mean += val
                    stddev += val ^ 2
                    i += 1
                End If
            Next

            ' find mode
            Dim maxBin As Integer = Integer.MinValue
            ' The mode is the index of the first bin with the highest count, stored as a bin index
            ' rather than a value; it is found before the cumulative sum, so it reflects raw
            ' counts.
            For j = 0 To histdata.Bins.Length - 1
                If histdata.Bins(j) > maxBin Then
                    histdata.Mode = j
                    maxBin = CInt(histdata.Bins(j))
                End If

            Next

            If _definition.CumulativeMode Then
                ' sum from left to right
                Dim total As Single = 0
                ' Turns the counts into a running total: counts 1, 0, 2 become 1, 1, 3, so the
                ' last bin holds every counted particle.
                For j = 0 To histdata.Bins.Length - 1
                    total += histdata.Bins(j)
                    histdata.Bins(j) = total
                Next
            End If

            mean /= i
            stddev = Math.Sqrt(Math.Abs((stddev / i) - (mean ^ 2)))

            ' log messes everything
            For j = 0 To histdata.Intervals.Length - 1
                ' Edges are stored as real values, 10 raised to each step. With the example above
                ' they are 0.1, 0.316, 1, 3.16 and 10, so the plain getPointPairList works on the
                ' log X axis.
                histdata.Intervals(j) = (10 ^ (rangeMinLog + (Interval * j)))
            Next

            histdata.Mean = mean
            histdata.StandardDeviation = stddev


        Else
            'linear
            Dim av As Single = 0
            Dim std As Single = 0
            Dim i As Integer = 0

            For j = 0 To particles.Count - 1
                Dim val As Single = _definition.Axis.GetValue(particles(j))

                ' Linear mode uses the half-open range from _rangeMin up to but not including
                ' _rangeMax.
                If val >= _rangeMin And val < _rangeMax Then

                    ' Example: a range of 0 to 8.9 with 4 bins gives an Interval of 2.225. A value
                    ' of 6 gives floor(6/2.225) = 2, the third bin.
                    Dim index As Integer = CInt(Math.Floor((val - _rangeMin) / Interval))
                    histdata.Bins(index) += 1
                    av += val
                    std += val ^ 2
                    i += 1
                End If
            Next

            ' find mode
            Dim maxBin As Integer = Integer.MinValue
            For j = 0 To histdata.Bins.Length - 1
                If histdata.Bins(j) > maxBin Then
                    histdata.Mode = j
                    maxBin = CInt(histdata.Bins(j))
                End If
            Next

            If _definition.CumulativeMode Then
                ' sum from left to right
                Dim total As Single = 0
                For j = 0 To histdata.Bins.Length - 1
                    total += histdata.Bins(j)
                    histdata.Bins(j) = total
                Next
            End If

            av /= i
            std = Math.Sqrt(Math.Abs((std / i) - (av ^ 2)))

            For j = 0 To histdata.Intervals.Length - 1
                ' Edge j is _rangeMin + j*Interval: 0, 2.225, 4.45, 6.675 and 8.9 for the example
                ' above.
                histdata.Intervals(j) = _rangeMin + (Interval * j)
            Next

            histdata.Mean = av
            histdata.StandardDeviation = std
        End If
        Return histdata
    End Function

    ''' <summary>
    ''' Adds the curves for one set: an optional dashed normal-distribution curve, then the filled
    ''' step outline of its bins. The X axis type and limits are reset on each call to the stored
    ''' range, in powers of ten when LogScale is on.
    ''' </summary>
    Private Sub plotDataForSet(ByRef histData As HistogramData, ByRef selset As Data.Analysis.CytoSet)

        ' Display Normal Distr if desired
        If _definition.OverlayNormalDistribution Then
            Dim gauss As PointPairList = histData.Distribution(_definition.CumulativeMode)

            With histGraph.GraphPane.AddCurve(selset.Name + " normal dist", gauss, selset.colorOfSet, SymbolType.None)
                .Line.Style = Drawing2D.DashStyle.Dash
                .Line.Width = 2
            End With
        End If

        Dim logHistData As PointPairList

        If _definition.LogScale Then
            histGraph.GraphPane.XAxis.Type = AxisType.Log
            histGraph.GraphPane.XAxis.Scale.Min = 10 ^ rangeMinLog
            histGraph.GraphPane.XAxis.Scale.Max = 10 ^ rangeMaxLog

        Else
            histGraph.GraphPane.XAxis.Type = AxisType.Linear
            histGraph.GraphPane.XAxis.Scale.Min = _rangeMin
            histGraph.GraphPane.XAxis.Scale.Max = _rangeMax
        End If

        ' getPointPairList is used in both modes because calculateHistogramForSet already stores
        ' log edges as real values; getPointPairListLog would raise them to the power of ten a
        ' second time.
        logHistData = histData.getPointPairList

        Dim c = histGraph.GraphPane.AddCurve(selset.Name, logHistData, selset.colorOfSet, SymbolType.None)
        ' An alpha of 180 out of 255 leaves overlapping set fills partly see-through.
        c.Line.Fill = New Fill(Color.FromArgb(180, selset.colorOfSet))
        c.Line.Fill.Type = FillType.Solid

        histGraph.GraphPane.YAxis.Scale.MaxAuto = True

    End Sub

    ''' <summary>
    ''' Lower whole decade of the range. A _rangeMin of 0.5 gives floor(-0.301) = -1, so the axis
    ''' starts at 0.1; a non-positive minimum falls back to -2, which is 0.01.
    ''' </summary>
    Public ReadOnly Property rangeMinLog As Integer
        Get
            rangeMinLog = If(_rangeMin <= 0, -2, Math.Floor(Math.Log10(_rangeMin)))
        End Get
    End Property

    ''' <summary>
    ''' Upper whole decade of the range. A _rangeMax of 8.9 gives ceiling(0.949) = 1, so the axis
    ''' ends at 10; a non-positive maximum falls back to 2, which is 100.
    ''' </summary>
    Public ReadOnly Property rangeMaxLog As Integer
        Get
            rangeMaxLog = If(_rangeMax <= 0, 2, Math.Ceiling(Math.Log10(_rangeMax)))
        End Get
    End Property

    ' this function returns the interval of datapoints within the histogram
    ' the calculation depends on the view (linear or log) and the range 
    Private ReadOnly Property Interval As Single
        Get

            ' In log mode the width is in decades, because the log bins index log10 values;
            ' rangeMaxLog - rangeMinLog is a whole number of decades split into NumberOfBins.
            If (Not _definition.LogScale) Then
                Interval = (_rangeMax - _rangeMin) / _definition.NumberOfBins
            Else
                Interval = (rangeMaxLog - rangeMinLog) / _definition.NumberOfBins
            End If
        End Get

    End Property

#Region "Save a .PNG image"

    ''' <summary>
    ''' Swaps ZedGraph's built-in menu item tagged "save_as" for one at the same position that opens
    ''' this control's export dialog.
    ''' </summary>
    Private Sub TimeGraph_ContextMenuBuilder(ByVal sender As ZedGraphControl, ByVal menuStrip As ContextMenuStrip, ByVal mousePt As System.Drawing.Point, ByVal objState As ZedGraphControl.ContextMenuObjectState) Handles histGraph.ContextMenuBuilder
        ' Add our custom menu item(s) to the context menu
        Dim Count As Integer = 0
        For Each itm As ToolStripMenuItem In menuStrip.Items
            If CType(itm.Tag, String) = "save_as" Then
                ' Add the new menu item (Save Image As...)
                Dim newItem As New ToolStripMenuItem()
                newItem.Name = "save_as"
                newItem.Tag = "save_as"
                newItem.Text = "Save Image As..."
                AddHandler newItem.Click, AddressOf SaveImageAsHandler
                menuStrip.Items.Insert(Count, newItem)

                ' Remove the "Save Image As..." Item
                menuStrip.Items.Remove(itm)
                ' Returning right after changing menuStrip.Items ends the For Each before it walks
                ' the modified collection.
                Return
            End If
            Count += 1
        Next
    End Sub

    ''' <summary>
    ''' Also wired to the toolbar save button; the dialog receives the graph pane and the shared
    ''' layout settings.
    ''' </summary>
    Private Sub SaveImageAsHandler(ByVal sender As Object, ByVal e As EventArgs) Handles tsbSaveImage.Click
        Try
            ' Create the dialog form
            Using dlg As New dlgExportImages(histGraph.GraphPane, _dotplotLayoutSettings, "")

                ' Show the dialog
                dlg.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format("An error occured while saving the image: '{0}'", ex.Message), "Image Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region ' Save a .PNG image

    ''' <summary>
    ''' The default file name is the work file's name without its extension, plus _hist.csv. Any
    ''' failure, including one while writing, ends in the same message.
    ''' </summary>
    Private Sub tsBtnSaveData_Click(sender As Object, e As EventArgs) Handles tsBtnSaveData.Click
        Try
            Dim sfd As New SaveFileDialog

            sfd.AddExtension = True
            sfd.Filter = "Histogram data (*.csv)|*.csv"
            sfd.DefaultExt = ".csv"
            sfd.OverwritePrompt = True
            sfd.FileName = IO.Path.GetFileNameWithoutExtension(_workfile.FileName) & "_hist.csv"


            If sfd.ShowDialog = DialogResult.OK Then
                WriteHistogramDataToCsv(sfd.FileName)
            End If
        Catch ex As Exception
            MsgBox("Data could not be saved, please check filename or disk space", MsgBoxStyle.Exclamation, "File save error")
        End Try
    End Sub

    Private Sub WriteHistogramDataToCsv(ByVal filename As String)
        Using writer As New System.IO.StreamWriter(filename, False)
            ' The first character of the current culture's list separator, for example ',' or ';',
            ' so spreadsheet software in that locale splits the columns.
            Dim sep As Char = Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator(0)
            Dim n_data = Math.Min(_workfile.Sets.Count(), _histData.Count)

            ' The header holds From and To, then a count column and a percent column for each
            ' visible set.
            writer.Write("From" & sep & "To")

            For i = 0 To n_data - 1
                If _workfile.Sets(i).Visible Then
                    writer.Write(sep & "#" & _workfile.Sets(i).Name & sep & "%")
                End If
            Next
            writer.WriteLine()

            ' binCount moves in step with i and selects the bin's lower and upper edge. The edges
            ' come from the first set's data, which all sets share because they are binned on one
            ' range and interval.
            Dim binCount As Integer = 0
            ' Percentages for every set are relative to the particle count of Sets(0), not each
            ' set's own count.
            Dim nPart As Integer = _workfile.Sets(0).Particles.Count()
            ' write data
            For i = 0 To _histData(0).Bins.Length - 1
                ' write interval
                writer.Write(_histData(0).Intervals(binCount) & sep & _histData(0).Intervals(binCount + 1))
                ' write data and % for different sets
                For k = 0 To n_data - 1
                    If _workfile.Sets(k).Visible Then
                        ' Example: 25 counts against 1000 particles in Sets(0) give 2.5. The
                        ' format "##0.0###" writes at least one and at most four decimals.
                        writer.Write(sep & _histData(k).Bins(i) & sep & Format(_histData(k).Bins(i) / nPart * 100, "##0.0###"))
                    End If
                Next
                binCount += 1

                ' end of line
                writer.WriteLine()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Applies the shared layout settings to the pane, sets the Y title, and shows the statistics
    ''' panel, the collapse button and the toolbar.
    ''' </summary>
    Private Sub setLayout()
        ' apply default settings to zed
        _dotplotLayoutSettings.ApplySettingsToGraphPane(histGraph.GraphPane)
        histGraph.GraphPane.YAxis.Title.Text = "Particle Count"

        'Shrink graph to make space for list with statistics
        If _mode = HistogramMode.Normal Then
            SplitContainer1.Panel2Collapsed = False
            btnCollapse.Visible = True
            ToolStripEx1.Visible = True
        Else
            SplitContainer1.Panel2Collapsed = False
            btnCollapse.Visible = True
            ToolStripEx1.Visible = True
        End If

    End Sub

#Region "Save and load settings"

    ''' <summary>
    ''' A shared event, so one change of the shared layout settings reaches every control instance
    ''' that subscribed in initialize.
    ''' </summary>
    Private Shared Event LayoutSettingsChanged()
    Private Shared Sub layoutChanged() Handles _dotplotLayoutSettings.PropertyChanged
        RaiseEvent LayoutSettingsChanged()
    End Sub

    ''' <summary>
    ''' Runs for every subscribed instance; the IsDisposed check skips controls that were closed but
    ''' are still on the shared event. plot recalculates only if the data are marked stale.
    ''' </summary>
    Private Sub handleLayoutSettingsChanged()
        ' Check if we need to update
        If Not Object.Equals(_histData, Nothing) AndAlso Not Me.IsDisposed Then
            ' Update plot
            setLayout()
            plot()
            histGraph.Invalidate()
        End If
    End Sub

#End Region ' Save and load settings

    ''' <summary>
    ''' Where the mouse went down; compared on mouse up to tell a click from a drag.
    ''' </summary>
    Private _mouseDownLocation As Point
    Private Function histGraph_MouseDownEvent(ByVal sender As ZedGraphControl, ByVal e As MouseEventArgs) As Boolean Handles histGraph.MouseDownEvent
        _mouseDownLocation = e.Location
        Return False
    End Function

    Private Function histGraph_MouseUpEvent(ByVal sender As ZedGraphControl, ByVal e As MouseEventArgs) As Boolean Handles histGraph.MouseUpEvent

        ' Alt plus a left click without movement resets the zoom: Y auto-scales from 0, and X
        ' returns to the computed range, in decades for log scale.
        If e.Location = _mouseDownLocation AndAlso e.Button = MouseButtons.Left AndAlso (System.Windows.Input.Keyboard.Modifiers And System.Windows.Input.ModifierKeys.Alt) > 0 Then
            'reset scales
            histGraph.GraphPane.YAxis.Scale.MaxAuto = True
            histGraph.GraphPane.YAxis.Scale.Min = 0

            'this makes sure that the range is limited to the ranges calculated from 3 sigma or the minmax
            If _definition.LogScale Then
                histGraph.GraphPane.XAxis.Scale.Min = 10 ^ rangeMinLog
                histGraph.GraphPane.XAxis.Scale.Max = 10 ^ rangeMaxLog
            Else
                histGraph.GraphPane.XAxis.Scale.Min = _rangeMin
                histGraph.GraphPane.XAxis.Scale.Max = _rangeMax
            End If
            histGraph.AxisChange()
            histGraph.Invalidate()
        End If

        ' Indicate that this handler doesn't completely handle the mouse event, so the rest of processing should be done
        Return False
    End Function

    ''' <summary>
    ''' ZedGraph draws the first curve in CurveList on top, so the curve labelled "Default (all)" is
    ''' moved toward the end, under the others, and the selected set's curve to index 0. Move takes
    ''' an offset from the current index, so -idx lands at 0 and Count - idx aims past the last
    ''' place.
    ''' </summary>
    Private Sub reorderSets()
        'Move the selected set in order to get it on top
        If Not _definition.OverlayNormalDistribution Then
            Dim idx As Integer = histGraph.GraphPane.CurveList.IndexOf("Default (all)")
            histGraph.GraphPane.CurveList.Move(idx, histGraph.GraphPane.CurveList.Count - idx)

            idx = histGraph.GraphPane.CurveList.IndexOf(_workfile.SelectedSet.Name)
            histGraph.GraphPane.CurveList.Move(idx, 0 - idx)
        Else
            Dim idx As Integer = histGraph.GraphPane.CurveList.IndexOf("Default (all)")
            histGraph.GraphPane.CurveList.Move(idx, histGraph.GraphPane.CurveList.Count - idx)

            idx = histGraph.GraphPane.CurveList.IndexOf(_workfile.SelectedSet.Name)
            histGraph.GraphPane.CurveList.Move(idx, 0 - idx)

        End If
    End Sub

    ''' <summary>
    ''' Each toggle flips the definition flag and mirrors it on the button; the redraw comes through
    ''' settingsChangedHandler when the definition raises settingsChanged.
    ''' </summary>
    Private Sub tsbCumulMode_Click(sender As Object, e As EventArgs) Handles tsbCumulMode.Click
        _definition.CumulativeMode = Not (_definition.CumulativeMode)
        tsbCumulMode.Checked = _definition.CumulativeMode
    End Sub

    ''' <summary>
    ''' Runs on every text change. Text that does not parse as a UInt16 (empty, negative, letters,
    ''' or above 65535) leaves the bin count unchanged.
    ''' </summary>
    Private Sub tsbNumberOfBins_Click(sender As Object, e As EventArgs) Handles tsbNumberOfBins.TextChanged
        Dim number As Integer
        If UInt16.TryParse(tsbNumberOfBins.Text, number) Then _definition.NumberOfBins = number
    End Sub

    Private Sub btnOverlayNorm_Click(sender As Object, e As EventArgs) Handles btnOverlayNorm.Click
        _definition.OverlayNormalDistribution = Not (_definition.OverlayNormalDistribution)
        btnOverlayNorm.Checked = _definition.OverlayNormalDistribution
    End Sub

    Private Sub btnLogscale_Click(sender As Object, e As EventArgs) Handles btnLogscale.Click
        _definition.LogScale = Not (_definition.LogScale)
        btnLogscale.Checked = _definition.LogScale
    End Sub

    Private Sub btn3Sig_Click(sender As Object, e As EventArgs) Handles btn3Sig.Click
        _definition.ThreeSigmaRange = Not (_definition.ThreeSigmaRange)
        btn3Sig.Checked = _definition.ThreeSigmaRange
    End Sub

    ''' <summary>
    ''' Pins the collapse button to the bottom-left corner of the first panel, with an arrow image
    ''' that matches the panel state; skipped when that panel is shorter than the button.
    ''' </summary>
    Private Sub rePositionCollapseButton()
        If SplitContainer1.Panel1.Height - btnCollapse.Height >= 0 Then

            If SplitContainer1.Panel2Collapsed Then
                btnCollapse.Image = My.Resources.control_090_small
                btnCollapse.Location = New System.Drawing.Point(SplitContainer1.Location.X, SplitContainer1.Panel1.Height - btnCollapse.Height)
            Else
                btnCollapse.Image = My.Resources.control_270_small
                btnCollapse.Location = New System.Drawing.Point(SplitContainer1.Location.X, SplitContainer1.Panel1.Height - btnCollapse.Height)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sizes the split so the second panel is just tall enough for the header, rows and margins;
    ''' the local named width holds the splitter distance. Example: a height of 300, a header of 23,
    ''' three rows of 22 and margins of 3 and 3 give 300 - 95 = 205. An empty grid reserves 40 extra
    ''' pixels, and a negative result leaves the splitter where it is.
    ''' </summary>
    Private Sub fitStatisticsPanel()

        If SplitContainer1.Panel2Collapsed = False Then
            Dim width As Integer
            If gridStatistics.Rows.Count > 0 Then

                width = SplitContainer1.Height - (gridStatistics.ColumnHeadersHeight + gridStatistics.Rows.Count * gridStatistics.Rows(0).Height + gridStatistics.Margin.Top + gridStatistics.Margin.Bottom)

            Else
                width = SplitContainer1.Height - (gridStatistics.ColumnHeadersHeight + gridStatistics.Margin.Top + gridStatistics.Margin.Bottom + 40)
            End If
            If width >= 0 Then
                SplitContainer1.SplitterDistance = width
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggling the panel changes Panel1's height, so the splitter is refit before the button is
    ''' moved to the new bottom edge.
    ''' </summary>
    Private Sub btnCollapse_Click(sender As Object, e As EventArgs) Handles btnCollapse.Click

        SplitContainer1.Panel2Collapsed = Not SplitContainer1.Panel2Collapsed
        fitStatisticsPanel()
        rePositionCollapseButton()

    End Sub


    ''' <summary>
    ''' Both the splitter and the button position depend on the container height, so they rerun on
    ''' every resize.
    ''' </summary>
    Private Sub ctrlHistogram_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try

            fitStatisticsPanel()
            rePositionCollapseButton()
        Catch ex As Exception

        End Try
    End Sub


    Public ReadOnly Property Definition As PlotSettings.HistPlotDefinition
        Get
            Return _definition
        End Get
    End Property

    Private Sub setScales()
        With histGraph.GraphPane
            .XAxis.Scale.MinAuto = True
            .XAxis.Scale.MaxAuto = True
            .YAxis.Scale.MinAuto = True
            .YAxis.Scale.MaxAuto = True
        End With
    End Sub

    ''' <summary>
    ''' Hands all four axis limits back to ZedGraph's auto-scaling, dropping any zoom and the
    ''' computed range limits; AxisChange then recomputes them from the curve data.
    ''' </summary>
    Private Sub tsbZoomToFit_Click(sender As Object, e As EventArgs) Handles tsbZoomToFit.Click
        setScales()
        histGraph.GraphPane.AxisChange()
        histGraph.Refresh()
    End Sub

    Partial Public Class HistogramData
        ''' <summary>
        ''' Bins holds the count, or the running total, per bin; Intervals holds the bin edges, one
        ''' more than the bins, so edges i and i+1 bound bin i.
        ''' </summary>
        Private _bins As Single()
        Public Property Bins As Single()
            Get
                Return _bins
            End Get
            Set(value As Single())
                _bins = value
            End Set
        End Property

        Private _intervals As Single()
        Public Property Intervals As Single()
            Get
                Return _intervals
            End Get
            Set(value As Single())
                _intervals = value
            End Set
        End Property

        Private _mu As Single
        Public Property Mean As Single
            Get
                Return _mu
            End Get
            Set(ByVal value As Single)
                _mu = value
            End Set
        End Property

        Private _sigma As Single
        Public Property StandardDeviation As Single
            Get
                Return _sigma
            End Get
            Set(ByVal value As Single)
                _sigma = value
            End Set
        End Property

        ''' <summary>
        ''' Index of the most populated bin, kept as a Single; ModeCount converts it back to an
        ''' index.
        ''' </summary>
        Private _mode As Single
        Public Property Mode As Single
            Get
                Return _mode
            End Get
            Set(ByVal value As Single)
                _mode = value

            End Set
        End Property

        Private _gauss As PointPairList

        Public ReadOnly Property ModeCount As Single
            Get
                ' Count of the mode bin; after a cumulative pass, this is the running total at
                ' that index.
                Return Bins(Mode)
            End Get
        End Property

        'Get the PointPairList containing the histogram data
        Public Function getPointPairList() As PointPairList
            ' Two points per bin at the same height, at its left and right edges, draw a
            ' flat-topped step outline. Example: bins 3 and 5 with edges 0, 1 and 2 give (0,3),
            ' (1,3), (1,5), (2,5).
            Dim list As PointPairList = New PointPairList

            For i As Integer = 0 To Bins.Length - 1
                list.Add(Intervals(i), Bins(i))
                list.Add(Intervals(i + 1), Bins(i))
            Next
            Return list
        End Function

        'Get the PointPairList containing the histogram data, for a log graph
        Public Function getPointPairListLog() As PointPairList
            ' For edges stored as exponents: each edge is raised to 10^edge before it is paired
            ' with the count.
            Dim list As PointPairList = New PointPairList

            For i As Integer = 0 To Bins.Length - 1
                list.Add(10 ^ (Intervals(i)), Bins(i))
                list.Add(10 ^ (Intervals(i + 1)), Bins(i))
            Next
            Return list
        End Function
    End Class

#Region "settings class"

    ''' <summary>
    ''' Bin count, scale and overlay switches with their defaults; every setter raises
    ''' settingsChanged, even when the value is unchanged.
    ''' </summary>
    Public Class HistogramSettings
        Private _nBins As Integer = 128
        Private _logScale As Boolean = False
        Private _threeSigmaRange As Boolean = False
        Private _cumulativeMode As Boolean = False
        Private _overlayNormalDist As Boolean = False

        Public Event settingsChanged()

        Public Property LogScale As Boolean
            Get
                Return _logScale
            End Get
            Set(ByVal value As Boolean)
                _logScale = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property ThreeSigmaRange As Boolean
            Get
                Return _threeSigmaRange
            End Get
            Set(ByVal value As Boolean)
                _threeSigmaRange = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property OverlayNormalDistribution As Boolean
            Get
                Return _overlayNormalDist
            End Get
            Set(ByVal value As Boolean)
                _overlayNormalDist = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        ''' <summary>
        ''' Values above 10000 are capped, and small negatives are made positive: 20000 becomes
        ''' 10000 and -5 becomes 5.
        ''' </summary>
        Public Property NumberOfBins As Integer
            Get
                Return _nBins
            End Get
            Set(ByVal value As Integer)
                'avoid setting too big values
                _nBins = Math.Abs(Math.Min(value, 10000))
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property CumulativeMode As Boolean
            Get
                Return _cumulativeMode
            End Get
            Set(ByVal value As Boolean)
                _cumulativeMode = value
                RaiseEvent settingsChanged()
            End Set
        End Property
    End Class
#End Region

End Class
