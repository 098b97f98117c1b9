Imports SolraVik.Data
Imports OxyPlot
Imports OxyPlot.Axes

''' <summary>
''' Plots the pressure logs (absolute on the left axis, differential on the right, both in mbar)
''' in seconds from the start of acquisition, like TemperatureDataModel.
''' </summary>
Public Class PressureDataModel
    Inherits SensorPlotModel

    Sub New()
        Title = "Pressures"
        Subtitle = ""
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Left, .Key = "absolute", .Title = "Absolute pressure (mbar)", .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Right, .Key = "differential", .Title = "Differential pressure (mbar)", .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Bottom, .Title = "Time (s)", .MajorGridlineStyle = LineStyle.None})
        PlotAreaBackground = OxyColors.LightGray
    End Sub

    Protected Overrides Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Dim dataStart As Date = dfw.MeasurementInfo.MeasurementStart.AddSeconds(dfw.MeasurementInfo.startAcquireTime)
        Dim sensors As SolraVik.Data.Data.SensorDataPointLogs = dfw.MeasurementInfo.sensorLogs

        ' Missing or empty logs are skipped, as in TemperatureDataModel.
        If sensors.intPressure_absolute IsNot Nothing AndAlso sensors.intPressure_absolute.Length > 0 Then
            AddSensorGraph(dataStart, "Absolute", OxyColors.Blue, sensors.intPressure_absolute, "absolute")
        End If
        If sensors.intPressure_differential IsNot Nothing AndAlso sensors.intPressure_differential.Length > 0 Then
            AddSensorGraph(dataStart, "Differential", OxyColors.Red, sensors.intPressure_differential, "differential")
        End If
        If sensors.PICintPressure_absolute IsNot Nothing AndAlso sensors.PICintPressure_absolute.Length > 0 Then
            AddSensorGraph(dataStart, "PIC absolute", OxyColors.DarkBlue, sensors.PICintPressure_absolute, "absolute")
        End If
        If sensors.PICintPressure_differential IsNot Nothing AndAlso sensors.PICintPressure_differential.Length > 0 Then
            AddSensorGraph(dataStart, "PIC differential", OxyColors.DarkRed, sensors.PICintPressure_differential, "differential")
        End If

        AddMeasurementIntervalAnnotation(0, CInt(dfw.MeasurementInfo.ActualMeasureTime), OxyColors.White)
        SetHorizontalAxisRange(-20, CInt(dfw.MeasurementInfo.ActualMeasureTime) + 20)
    End Sub

End Class
