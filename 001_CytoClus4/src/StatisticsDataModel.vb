' Keeps a per-set summary table and a two-axis bar chart for the sets of the loaded work file.
' SetDataFileWrapper stores the work file and registers this model with it. It also builds the
' total-fluorescence axis used for per-particle values, then fills the table and chart. The
' update* notifications, apart from the empty updateParticleSelected, rebuild everything through
' OnSetsChange, which also raises a change notice for Table. Each rebuild clears the table rows,
' adds one row per non-child set, and rebinds the column series to the visible sets. A rebuild
' needs both _wf and totalFLRedAxis to have been set by a prior SetDataFileWrapper call with a
' work file.
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Reflection
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling.Channel
Imports log4net
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series

Public Class StatisticsDataModel
    Inherits DataModel

    Private Shared _log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    Public ReadOnly Property Table As DataTable
        Get
            Return _table
        End Get
    End Property

    Public ReadOnly Property BarData As PlotModel
        Get
            Return _barData
        End Get
    End Property

    ''' <summary>
    ''' Built in SetDataFileWrapper from the work file's settings. AddSetsInfo reads one value per
    ''' particle through it.
    ''' </summary>
    Private totalFLRedAxis As SingleAxis
    ''' <summary>
    ''' Replaced in the constructor by a table carrying the columns from AddColumns.
    ''' </summary>
    Private _table As DataTable = New DataTable()
    Private _wf As WorkFile
    Private _barData As PlotModel
    ''' <summary>
    ''' Kept as fields so AddSetsInfo can add the same two value axes back after clearing the axis
    ''' list.
    ''' </summary>
    Private _countAxis As LinearAxis
    Private _flredAxis As LinearAxis


    Sub New()
        Dim tbl = New DataTable

        AddColumns(tbl)
        _table = tbl

        Dim plt = New PlotModel
        InitializeBarData(plt)
        _barData = plt

    End Sub

    Public Sub SetDataFileWrapper(wf As WorkFile)
        If wf IsNot Nothing Then   'New scatter data file loaded
            _wf = wf
            ' Registers this model with the work file. The Else branch undoes this with
            ' ResetSetStatisticsDataModel when the file is removed.
            _wf.SetStatisticsDataModel(Me)

            Dim chw = _wf.Datafile.CytoSettings.getChannellistItemByType(SolraVik.CytoSettings.ChannelTypesEnum.TotalFluorescence)
            ' Uses the channel of type TotalFluorescence with its maximum parameter as the
            ' per-particle value summed for each set.
            totalFLRedAxis = New SingleAxis(chw, ChannelData.ParameterSelector.p_Max, _wf.Datafile.CytoSettings)
            ' Old rows must go first, because the set column is unique and every set would
            ' otherwise be added a second time.
            _table.Rows.Clear()
            Try
                AddSetsInfo(_wf.Sets, _table, _barData)
            Catch ex As Exception
                _log.Error("Error adding datasets!", ex)
                System.Windows.MessageBox.Show($"Could not add data sets to the statisticsview: {ex.Message}", "Statistics View Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End Try
        Else   'Scatter data removed, or new scattergram selected with no data
            If _wf IsNot Nothing Then
                _wf.ResetSetStatisticsDataModel()
            End If
            _wf = Nothing
        End If
    End Sub


    ''' <summary>
    ''' If no work file is loaded, _wf.Sets fails inside the Try, and the error ends up in the
    ''' message box instead of the caller.
    ''' </summary>
    Private Sub OnSetsChange()

        _table.Rows.Clear()

        Try
            AddSetsInfo(_wf.Sets, _table, _barData)
        Catch ex As Exception
            _log.Error("Error adding datasets!", ex)
            System.Windows.MessageBox.Show($"Could not add data sets to the statisticsview: {ex.Message}", "Statistics View Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
        End Try

        ' Raised after the rows are rebuilt so views bound to Table re-read the complete set list.
        DispatchPropertyChanged("Table")
    End Sub

    Public Sub updateAll()
        OnSetsChange()
    End Sub

    ''' <summary>
    ''' Does nothing, so a particle selection change leaves the table and chart as they are.
    ''' </summary>
    Public Sub updateParticleSelected()

    End Sub

    Public Sub updateSetsVisibleChanged()
        OnSetsChange()
    End Sub

    Public Sub updateSetsNameChanged()
        OnSetsChange()
    End Sub

    Public Sub updateSetsIndicesChanged()
        OnSetsChange()
    End Sub

    Public Sub updateSetsColorChange()
        OnSetsChange()
    End Sub

    Public Sub updateActiveSetChanged()
        OnSetsChange()
    End Sub

    Private Sub AddSetsInfo(sets As SetsList, tbl As DataTable, barData As PlotModel)

        Dim flRd As ChannelData.ParameterSelector = ChannelData.getParameterFromName("Total")
        Dim data As ObservableCollection(Of SetBarDataInfo) = New ObservableCollection(Of SetBarDataInfo)
        ' Indexed by particle index. Each set's ParticleIndices look up their values here.
        Dim values() As Single = totalFLRedAxis.GetValues(_wf.Datafile)

        For Each st As CytoSet In sets

            ' Child-only sets get neither a table row nor a bar.
            If st.ChildOnly Then
                Continue For  'Child sets are displayed in the hierarchical list
            End If


            ' A separate Try per set lets one failing set be skipped while the rest are still
            ' added. A row only appears once Rows.Add succeeds, so a duplicate set name breaks the
            ' unique set column and drops that set from both table and chart.
            Try
                Dim flsum As Double = 0
                Dim newRow As DataRow = tbl.NewRow

                newRow.Item("color") = st.colorOfSet.Name
                newRow.Item("set") = st.Name
                newRow.Item("count") = st.ParticleIndices.Count
                ' Percentage is a fraction, so 0.25 is stored as 25.
                newRow.Item("percentage") = st.Percentage * 100
                newRow.Item("concentration") = st.Concentration(SolraVik.Data.ConcentrationModeEnum.cytometer)

                ' For indices {3, 7} with values 1.5 and 2.0, flsum becomes 3.5. A set with no
                ' particles gets 0.
                For Each i In st.ParticleIndices
                    flsum += values(i)
                Next

                newRow.Item("flred") = flsum
                tbl.Rows.Add(newRow)
                ' Hidden sets still get a table row but no bars.
                If st.Visible Then
                    data.Add(New SetBarDataInfo(st.Name, st.ParticleIndices.Count, flsum))
                End If
            Catch ex As Exception
                _log.Error("Error adding set", ex)
                System.Windows.MessageBox.Show($"Could not add set '{st.Name}' to the statistics view: {ex.Message}", "Statistics View Error", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Error)
            End Try


        Next

        ' Labels come from each item's Label property, in the same order as the column series
        ' items, so each label lines up with its bars.
        Dim slabel As New CategoryAxis() With {.Title = "Sets", .LabelField = "Label"}
        slabel.ItemsSource = data

        ' Clearing and re-adding the axes keeps a single category axis per rebuild while the two
        ' value axes are reused.
        barData.Axes.Clear()
        barData.Axes.Add(_countAxis)
        barData.Axes.Add(_flredAxis)
        barData.Axes.Add(slabel)

        Dim cseries1 = New ColumnSeries
        cseries1.Title = "Counts"
        cseries1.ValueField = "Count"
        cseries1.ItemsSource = data
        ' These keys match the Key values set in InitializeBarData, so counts use the left axis
        ' and fluorescence sums use the right.
        cseries1.YAxisKey = "count"

        Dim cseries2 = New ColumnSeries
        cseries2.Title = "Total FlRed"
        cseries2.ValueField = "FlRed"
        cseries2.ItemsSource = data
        cseries2.YAxisKey = "flred"

        barData.Series.Clear()
        barData.Series.Add(cseries1)
        barData.Series.Add(cseries2)
        ' True makes OxyPlot re-read the ItemsSource collections, which the column series draw
        ' from.
        barData.InvalidatePlot(True)

    End Sub

    Private Sub InitializeBarData(barData As PlotModel)

        barData.Title = "Set Info"

        barData.Subtitle = ""


        _countAxis = New LinearAxis

        _countAxis.Position = AxisPosition.Left
        _countAxis.Title = "Count"
        _countAxis.Key = "count"

        ' Only the lower bound is fixed; the upper bound still scales to the largest count.
        _countAxis.Minimum = 0

        _countAxis.MajorGridlineStyle = LineStyle.None
        _countAxis.MinorGridlineStyle = LineStyle.None

        _flredAxis = New LinearAxis

        _flredAxis.Position = AxisPosition.Right
        _flredAxis.Title = "Total FlRed"
        _flredAxis.Minimum = 0
        _flredAxis.Key = "flred"

        _flredAxis.MajorGridlineStyle = LineStyle.None
        _flredAxis.MinorGridlineStyle = LineStyle.None


        barData.Axes.Add(_countAxis)
        barData.Axes.Add(_flredAxis)

    End Sub

    ''' <summary>
    ''' Defines six columns. ReadOnly only blocks changes to rows already in the table, which is why
    ''' AddSetsInfo fills each new row before adding it.
    ''' </summary>
    Private Sub AddColumns(tbl As DataTable)
        Dim col As DataColumn
        col = New DataColumn
        col.DataType = Type.GetType("System.String")
        col.ColumnName = "color"
        col.Caption = ""
        col.ReadOnly = True
        col.Unique = False
        tbl.Columns.Add(col)

        col = New DataColumn
        col.DataType = Type.GetType("System.String")
        col.ColumnName = "set"
        col.Caption = "Set"
        col.ReadOnly = True
        ' Set names must be unique; a duplicate makes Rows.Add throw, and that set is then
        ' skipped.
        col.Unique = True
        tbl.Columns.Add(col)

        col = New DataColumn
        col.DataType = Type.GetType("System.Int32")
        col.ColumnName = "count"
        col.Caption = "Count"
        col.ReadOnly = True
        col.Unique = False
        tbl.Columns.Add(col)

        col = New DataColumn
        col.DataType = Type.GetType("System.Double")
        col.ColumnName = "percentage"
        col.Caption = "Perc."
        col.ReadOnly = True
        col.Unique = False
        tbl.Columns.Add(col)

        col = New DataColumn
        col.DataType = Type.GetType("System.Double")
        col.ColumnName = "concentration"
        col.Caption = "Conc."
        col.ReadOnly = True
        col.Unique = False
        tbl.Columns.Add(col)

        col = New DataColumn
        col.DataType = Type.GetType("System.Double")
        col.ColumnName = "flred"
        col.Caption = "Total FlRed"
        col.ReadOnly = True
        col.Unique = False
        tbl.Columns.Add(col)
    End Sub



End Class
