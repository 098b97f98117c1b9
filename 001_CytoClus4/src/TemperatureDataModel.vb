' Plots the instrument's logged temperatures against time for one measurement. The constructor
' adds a left temperature axis and a bottom time axis. The base SetDataFileWrapper calls
' ProcessDataFileWrapper, which adds one coloured line per non-empty temperature log, shades the
' measurement window and fixes the time range around it.
Imports System.Windows.Media
Imports SolraVik.Data
Imports OxyPlot

Public Class TemperatureDataModel
    Inherits SensorPlotModel


    Sub New()

        Title = "Temperatures"
        Subtitle = ""

        Dim yAxis As New OxyPlot.Axes.LinearAxis With {
            .Position = OxyPlot.Axes.AxisPosition.Left,
            .Title = "Temperature (°C) ",
            .MajorGridlineStyle = LineStyle.None,
            .MinorGridlineStyle = LineStyle.None
        }
        Dim xAxis As New OxyPlot.Axes.LinearAxis With {
            .Position = OxyPlot.Axes.AxisPosition.Bottom,
            .Title = "Time (s)",
            .MajorGridlineStyle = LineStyle.None
        }
        Axes.Add(yAxis)
        Axes.Add(xAxis)

        ' The light gray makes the white measurement window added later stand out from the rest of
        ' the plot area.
        PlotAreaBackground = OxyPlot.OxyColors.LightGray
    End Sub

    Protected Overrides Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Dim dataStart As Date = dfw.MeasurementInfo.MeasurementStart

        ' Time zero is the start of acquisition, not of the measurement. With MeasurementStart
        ' 12:00:00 and startAcquireTime 30, a reading at 12:00:10 plots at x = -20.
        dataStart = dataStart.AddSeconds(dfw.MeasurementInfo.startAcquireTime)

        Dim sensors As SolraVik.Data.Data.SensorDataPointLogs = dfw.MeasurementInfo.sensorLogs

        ' Logs that are Nothing or empty are skipped, so they add neither a line nor a legend
        ' entry.
        If Not sensors.SystemTemp Is Nothing AndAlso sensors.SystemTemp.Length > 0 Then
            AddSensorGraph(dataStart, "System", Colors.Red, dfw.MeasurementInfo.sensorLogs.SystemTemp)
        End If
        If Not sensors.SheathTemp Is Nothing AndAlso sensors.SheathTemp.Length > 0 Then
            AddSensorGraph(dataStart, "Sheath", Colors.Green, dfw.MeasurementInfo.sensorLogs.SheathTemp)
        End If
        If Not sensors.LaserTemp Is Nothing AndAlso sensors.LaserTemp.Length > 0 Then
            AddSensorGraph(dataStart, "Laser", Colors.Blue, dfw.MeasurementInfo.sensorLogs.LaserTemp)
        End If
        If Not sensors.PMTTemp Is Nothing AndAlso sensors.PMTTemp.Length > 0 Then
            AddSensorGraph(dataStart, "PMT", Colors.Orange, dfw.MeasurementInfo.sensorLogs.PMTTemp)
        End If
        If Not sensors.BuoyTemp Is Nothing AndAlso sensors.BuoyTemp.Length > 0 Then
            AddSensorGraph(dataStart, "Buoy", Colors.Yellow, dfw.MeasurementInfo.sensorLogs.BuoyTemp)
        End If
        If Not sensors.internalTemperature Is Nothing AndAlso sensors.internalTemperature.Length > 0 Then
            AddSensorGraph(dataStart, "Internal", Colors.Black, dfw.MeasurementInfo.sensorLogs.internalTemperature)
        End If

        ' Shades x from 0 to the actual measure time, rounded by CInt, so 299.6 s becomes 300. The
        ' axis then shows 20 s on each side, giving -20 to 320.
        AddMeasurementIntervalAnnotation(0, CInt(dfw.MeasurementInfo.ActualMeasureTime), OxyColors.White)
        SetHorizontalAxisRange(-20, CInt(dfw.MeasurementInfo.ActualMeasureTime) + 20)
    End Sub

End Class
