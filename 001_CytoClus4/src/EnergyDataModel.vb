Imports SolraVik.Data
Imports OxyPlot
Imports OxyPlot.Axes

''' <summary>
''' Plots the power logs: the supply voltage (V, left axis) and the battery recharge current (mA,
''' right axis), in seconds from the start of acquisition.
''' </summary>
Public Class EnergyDataModel
    Inherits SensorPlotModel

    Sub New()
        Title = "Energy"
        Subtitle = ""
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Left, .Key = "voltage", .Title = "Supply voltage (V)", .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Right, .Key = "current", .Title = "Recharge current (mA)", .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Bottom, .Title = "Time (s)", .MajorGridlineStyle = LineStyle.None})
        PlotAreaBackground = OxyColors.LightGray
    End Sub

    Protected Overrides Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Dim dataStart As Date = dfw.MeasurementInfo.MeasurementStart.AddSeconds(dfw.MeasurementInfo.startAcquireTime)
        Dim sensors As SolraVik.Data.Data.SensorDataPointLogs = dfw.MeasurementInfo.sensorLogs

        If sensors.ExtSupplyPowerVoltage IsNot Nothing AndAlso sensors.ExtSupplyPowerVoltage.Length > 0 Then
            AddSensorGraph(dataStart, "Supply voltage", OxyColors.Green, sensors.ExtSupplyPowerVoltage, "voltage")
        End If
        If sensors.IntRecharge IsNot Nothing AndAlso sensors.IntRecharge.Length > 0 Then
            AddSensorGraph(dataStart, "Recharge", OxyColors.Orange, sensors.IntRecharge, "current")
        End If

        AddMeasurementIntervalAnnotation(0, CInt(dfw.MeasurementInfo.ActualMeasureTime), OxyColors.White)
        SetHorizontalAxisRange(-20, CInt(dfw.MeasurementInfo.ActualMeasureTime) + 20)
    End Sub

End Class
