' Sets up a base plot for sensor readings over time. A caller passes a data file wrapper to
' SetDataFileWrapper, which hands it to the overridable ProcessDataFileWrapper and then redraws.
' The base ProcessDataFileWrapper throws, so each concrete plot must override it. Overrides build
' the plot with the protected helpers. The AddSensorGraph variants turn a logged point list into a
' line series whose x value is seconds since a given start. Other helpers shade a time window and
' fix the bottom axis range. The constructor sets legend and margin styling for all subclasses.
Imports SolraVik.Data
Imports OxyPlot
Imports OxyPlot.Annotations
Imports OxyPlot.Axes
Imports OxyPlot.Series

Public Class SensorPlotModel
    Inherits PlotModel

    'Constructor
    Public Sub New()
        LegendBorder = OxyColors.Black
        LegendBackground = OxyColor.FromAColor(200, OxyColors.White)
        LegendPosition = OxyPlot.LegendPosition.TopRight
        LegendPlacement = OxyPlot.LegendPlacement.Inside
        LegendOrientation = OxyPlot.LegendOrientation.Horizontal
        ' OxyThickness takes left, top, right and bottom, so this leaves 60 on the left, right and
        ' bottom and 4 on top. Setting the margins explicitly stops OxyPlot from sizing them
        ' automatically.
        PlotMargins = New OxyThickness(60, 4, 60, 60)
    End Sub

    Public Sub SetDataFileWrapper(dfw As DataFileWrapper)

        ' The override adds its series and annotations first, so the redraw below already sees
        ' them.
        ProcessDataFileWrapper(dfw)

        ' The False argument skips re-reading series data from item sources, and the series built
        ' here fill their Points directly.
        InvalidatePlot(False) 'invalidate the plot because of new data

    End Sub

    ''' <summary>
    ''' Subclasses must override this; calling SetDataFileWrapper on a class that doesn't override
    ''' it ends in this exception.
    ''' </summary>
    Protected Overridable Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Throw New NotImplementedException("MustOverride")
    End Sub

    ''' <summary>
    ''' Each point's x is its time minus dataStart in seconds, so a point at 10:00:05 with dataStart
    ''' 10:00:00 plots at x = 5, and points before dataStart get negative x. Points keep list order,
    ''' and the series uses the default y axis.
    ''' </summary>
    Protected Sub AddSensorGraph(dataStart As Date, name As String, lineColor As Windows.Media.Color, dataPoints As Data.DataPointList)
        Dim newSeries As New LineSeries

        newSeries.Title = name
        newSeries.Color = OxyColor.FromArgb(lineColor.A, lineColor.R, lineColor.G, lineColor.B)
        For Each point As Data.DataPointList.datapoint In dataPoints.DataList
            newSeries.Points.Add(New DataPoint((point.time - dataStart).TotalSeconds, point.data))
        Next
        Series.Add(newSeries)
    End Sub

    ''' <summary>
    ''' The same as the overload above, but YAxisKey ties the series to the axis whose Key equals
    ''' axisKey.
    ''' </summary>
    Protected Sub AddSensorGraph(dataStart As Date, name As String, lineColor As Windows.Media.Color, dataPoints As Data.DataPointList, axisKey As String)
        Dim newSeries As New LineSeries

        newSeries.Title = name
        newSeries.Color = OxyColor.FromArgb(lineColor.A, lineColor.R, lineColor.G, lineColor.B)
        For Each point As Data.DataPointList.datapoint In dataPoints.DataList
            newSeries.Points.Add(New DataPoint((point.time - dataStart).TotalSeconds, point.data))
        Next
        newSeries.YAxisKey = axisKey
        Series.Add(newSeries)
    End Sub

    ''' <summary>
    ''' The same with an OxyPlot colour, for models that need nothing from WPF.
    ''' </summary>
    Protected Sub AddSensorGraph(dataStart As Date, name As String, lineColor As OxyColor, dataPoints As Data.DataPointList, Optional axisKey As String = Nothing)
        ' When axisKey is left as Nothing, the series falls back to the default y axis, just like
        ' the overload without a key.
        Dim newSeries As New LineSeries With {.Title = name, .Color = lineColor, .YAxisKey = axisKey}
        For Each point As Data.DataPointList.datapoint In dataPoints.DataList
            newSeries.Points.Add(New DataPoint((point.time - dataStart).TotalSeconds, point.data))
        Next
        Series.Add(newSeries)
    End Sub

    ''' <summary>
    ''' Plots each value with its sign flipped, so a reading of 3.2 is drawn at -3.2. The time axis
    ''' is handled as in AddSensorGraph.
    ''' </summary>
    Protected Sub AddSensorGraphNegated(dataStart As Date, name As String, lineColor As Windows.Media.Color, dataPoints As Data.DataPointList)
        Dim newSeries As New LineSeries

        newSeries.Title = name
        newSeries.Color = OxyColor.FromArgb(lineColor.A, lineColor.R, lineColor.G, lineColor.B)
        For Each point As Data.DataPointList.datapoint In dataPoints.DataList
            newSeries.Points.Add(New DataPoint((point.time - dataStart).TotalSeconds, -1.0 * point.data))
        Next
        Series.Add(newSeries)
    End Sub

    ''' <summary>
    ''' Draws a filled, outline-free rectangle from startSeconds to stopSeconds that runs from
    ''' -500000 to 500000 on the y axis. It covers the full plot height whenever the data lie inside
    ''' that range, and it sits below the axes so series stay on top.
    ''' </summary>
    Protected Sub AddMeasurementIntervalAnnotation(startSeconds As Integer, stopSeconds As Integer, color As OxyColor)
        Dim area As New PolygonAnnotation

        area.Layer = AnnotationLayer.BelowAxes
        area.LineStyle = LineStyle.None
        area.Fill = color
        area.Points.Add(New DataPoint(startSeconds, -500000))
        area.Points.Add(New DataPoint(startSeconds, 500000))
        area.Points.Add(New DataPoint(stopSeconds, 500000))
        area.Points.Add(New DataPoint(stopSeconds, -500000))

        Annotations.Add(area)
    End Sub

    ''' <summary>
    ''' Only the first axis at the bottom position is changed. With no bottom axis, nothing happens.
    ''' Fixed limits stop that axis from autoscaling to the data.
    ''' </summary>
    Protected Sub SetHorizontalAxisRange(min As Integer, max As Integer)
        For Each axis As Axes.Axis In Axes
            If axis.Position = AxisPosition.Bottom Then
                axis.Minimum = min
                axis.Maximum = max
                Return
            End If
        Next
    End Sub
End Class
