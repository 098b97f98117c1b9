Imports SolraVik.Data
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series

''' <summary>
''' One bar per detector: its background level (mV) measured before acquisition.
''' </summary>
Public Class BackgroundLevelsDataModel
    Inherits SensorPlotModel

    Private ReadOnly _detectors As New CategoryAxis With {.Position = AxisPosition.Bottom, .Title = "Detector"}

    Sub New()
        Title = "Background levels"
        Subtitle = ""
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Left, .Title = "Background level (mV)", .Minimum = 0, .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(_detectors)
    End Sub

    Protected Overrides Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Dim levels As New ColumnSeries With {.Title = "Background", .FillColor = OxyColors.SteelBlue}
        Dim backgrounds As Double() = dfw.MeasurementInfo.DetectorBackgroundLevel.DetectorBackgrounds
        For i As Integer = 0 To backgrounds.Length - 1
            _detectors.Labels.Add((i + 1).ToString())
            levels.Items.Add(New ColumnItem(backgrounds(i)))
        Next
        Series.Add(levels)
    End Sub

End Class
