Imports System.IO
Imports CytoClus4
Imports OxyPlot.Axes
Imports OxyPlot.Series
Imports SolraVik.Data
Imports SolraVik.Data.Data
Imports Xunit

''' <summary>
''' The side views' data models, filled from a data file made and read back here (the WPF views and
''' the WPF-coloured TemperatureDataModel can't run under Mono).
''' </summary>
Public Class ViewModelsTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _path As String = Path.Combine(Path.GetTempPath(), "vmt_" & Guid.NewGuid().ToString("N") & ".cyz")
    Private ReadOnly _dfw As DataFileWrapper

    ''' <summary>
    ''' A file whose acquisition starts 5 s after the measurement and lasts 10 s (flush from 0 s),
    ''' with 4 particles saved of 10 counted, sensor logs at 0, 4 and 8 s of acquisition and three
    ''' detector backgrounds.
    ''' </summary>
    Public Sub New()
        Dim df = _files.NewDataFile(_files.Preset(), 4)
        Dim mi = df.MeasurementInfo
        mi.startFlushTime = 0
        mi.startAcquireTime = 5
        mi.endAcquireTime = 15
        mi.NumberofParticles_smartTriggered = 10
        mi.PreConcentration = 0.3
        mi.DetectorBackgroundLevel.DetectorBackgrounds = {1.5, 2.5, 12.0}
        Dim acquire = mi.MeasurementStart.AddSeconds(5)
        mi.sensorLogs.intPressure_absolute = SensorLog("abs", acquire, 1000, 1010, 1020)
        mi.sensorLogs.intPressure_differential = SensorLog("diff", acquire, 40, 42, 44)
        mi.sensorLogs.ExtSupplyPowerVoltage = SensorLog("volt", acquire, 12.1, 12.0, 11.9)
        mi.sensorLogs.IntRecharge = SensorLog("recharge", acquire, 300, 200, 100)
        _files.SaveSegmented(_path, df, _files.MakeParticles(df, 4))
        _dfw = New DataFileWrapper(_path, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(_path)
        _files.Dispose()
    End Sub

    Private Shared Function SensorLog(name As String, acquire As Date, ParamArray values As Double()) As DataPointList
        Dim log As New DataPointList(name)
        For i = 0 To values.Length - 1
            log.DataList.Add(New DataPointList.datapoint(acquire.AddSeconds(4 * i), values(i)))
        Next
        Return log
    End Function

    Private Shared Sub AssertLine(series As LineSeries, axisKey As String, ParamArray values As Double())
        Assert.Equal(axisKey, series.YAxisKey)
        Assert.Equal({0.0, 4.0, 8.0}, series.Points.Select(Function(p) p.X))
        Assert.Equal(values, series.Points.Select(Function(p) p.Y))
    End Sub

    <Fact>
    Public Sub PressurePlotHoldsTheFilesPressureLogs()
        Dim model As New PressureDataModel()
        model.SetDataFileWrapper(_dfw)
        Dim lines = model.Series.OfType(Of LineSeries)().ToList()
        ' the PIC logs are absent, so they get no line
        Assert.Equal(2, lines.Count)
        AssertLine(lines(0), "absolute", 1000, 1010, 1020)
        AssertLine(lines(1), "differential", 40, 42, 44)
        Assert.Equal({-20.0, 30.0}, {model.Axes.Last().Minimum, model.Axes.Last().Maximum})
    End Sub

    <Fact>
    Public Sub EnergyPlotHoldsTheFilesVoltageAndRecharge()
        Dim model As New EnergyDataModel()
        model.SetDataFileWrapper(_dfw)
        Dim lines = model.Series.OfType(Of LineSeries)().ToList()
        AssertLine(lines(0), "voltage", 12.1, 12.0, 11.9)
        AssertLine(lines(1), "current", 300, 200, 100)
    End Sub

    <Fact>
    Public Sub SamplePumpPlotRunsFromFlushToEndAtTheSetSpeed()
        Dim model As New SamplePumpDataModel()
        model.SetDataFileWrapper(_dfw)
        Dim pump = model.Series.OfType(Of LineSeries)().Single()
        Assert.Equal({-5.0, 10.0}, pump.Points.Select(Function(p) p.X))
        Assert.Equal({2.0, 2.0}, pump.Points.Select(Function(p) p.Y))
        ' speed 2 µL/s: 15 s pumped, 10 s analysed
        Assert.Equal(String.Format("Pumped {0:0.00} µL, analysed {1:0.00} µL", 30.0, 20.0), model.Subtitle)
    End Sub

    <Fact>
    Public Sub BackgroundLevelsHaveOneBarPerDetector()
        Dim model As New BackgroundLevelsDataModel()
        model.SetDataFileWrapper(_dfw)
        Dim bars = model.Series.OfType(Of ColumnSeries)().Single()
        Assert.Equal({1.5, 2.5, 12.0}, bars.Items.Select(Function(c) c.Value))
        Assert.Equal({"1", "2", "3"}, model.Axes.OfType(Of CategoryAxis)().Single().Labels)
    End Sub

    <Fact>
    Public Sub ConcentrationBarsAreCountedSavedAndPreMeasured()
        Dim model As New ConcentrationDataModel()
        model.SetDataFileWrapper(_dfw)
        Dim bars = model.Series.OfType(Of ColumnSeries)().Single()
        ' 10 counted and 4 saved over 20 µL analysed; 0.3/µL counted by the hardware before
        Assert.Equal({0.5, 0.2, 0.3}, bars.Items.Select(Function(c) Math.Round(c.Value, 6)))
    End Sub
End Class
