Imports System.IO
Imports SolraVik.Data
Imports Xunit

''' <summary>The application's WinForms panes that work on a data file alone (no WPF), under Xvfb.</summary>
Public Class AppTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "app_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    Private Function MakeFile(name As String, measureTime As Double) As String
        Dim df = _files.NewDataFile(_files.Preset(), 4)
        df.MeasurementInfo.ActualMeasureTime = measureTime
        Dim file = Path.Combine(_dir, name)
        _files.SaveSegmented(file, df, _files.MakeParticles(df, 4))
        Return file
    End Function

    <Fact>
    Public Sub SensorChecksOfAFile()
        Using checks As New CytoClus4.ctrlSensorChecks(New DataFileWrapper(MakeFile("ok.cyz", 10), False))
            Assert.True(checks.isOk)
        End Using
        ' No measuring time: no analysed volume, so no concentration.
        Using checks As New CytoClus4.ctrlSensorChecks(New DataFileWrapper(MakeFile("novolume.cyz", 0), False))
            Assert.False(checks.isOk)
            Dim rows = Plot3dTests.Descendants(Of DataGridView)(checks).Single().Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(0).Value.ToString())
            Assert.Contains("Concentration: No concentration information available for this file.", rows)
        End Using
    End Sub

End Class
