Imports SolraVik.Data
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series

''' <summary>
''' Plots the sample pump's speed from the start of flushing to the end of acquisition, in seconds
''' from the start of acquisition; the subtitle gives the pumped and analysed volumes.
''' </summary>
Public Class SamplePumpDataModel
    Inherits SensorPlotModel

    Sub New()
        Title = "Sample pump"
        Subtitle = ""
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Left, .Title = "Speed (µL/s)", .Minimum = 0, .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Bottom, .Title = "Time (s)", .MajorGridlineStyle = LineStyle.None})
        PlotAreaBackground = OxyColors.LightGray
    End Sub

    Protected Overrides Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Dim info = dfw.MeasurementInfo
        Dim speed As Double = dfw.MeasurementSettings.SamplePompSpeed
        Dim pump As New LineSeries With {.Title = "Sample pump", .Color = OxyColors.Blue}
        pump.Points.Add(New DataPoint(info.startFlushTime - info.startAcquireTime, speed))
        pump.Points.Add(New DataPoint(info.endAcquireTime - info.startAcquireTime, speed))
        Series.Add(pump)
        Subtitle = String.Format("Pumped {0:0.00} µL, analysed {1:0.00} µL", dfw.pumpedVolume, dfw.analyzedVolume)

        AddMeasurementIntervalAnnotation(0, CInt(info.ActualMeasureTime), OxyColors.White)
        SetHorizontalAxisRange(CInt(info.startFlushTime - info.startAcquireTime) - 20, CInt(info.ActualMeasureTime) + 20)
    End Sub

End Class
