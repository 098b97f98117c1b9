Imports SolraVik.Data
Imports OxyPlot
Imports OxyPlot.Axes
Imports OxyPlot.Series

''' <summary>
''' The file's concentrations (particles/µL) side by side: all particles counted, the particles
''' saved, and the count the hardware made before the measurement.
''' </summary>
Public Class ConcentrationDataModel
    Inherits SensorPlotModel

    Private Shared ReadOnly MODES As ConcentrationModeEnum() = {ConcentrationModeEnum.cytometer, ConcentrationModeEnum.LowConcentration, ConcentrationModeEnum.Pre_measurement_PIC}

    Sub New()
        Title = "Concentration"
        Subtitle = ""
        Axes.Add(New LinearAxis With {.Position = AxisPosition.Left, .Title = "Concentration (n/µL)", .Minimum = 0, .MajorGridlineStyle = LineStyle.None, .MinorGridlineStyle = LineStyle.None})
        Axes.Add(New CategoryAxis With {.Position = AxisPosition.Bottom, .ItemsSource = {"Counted", "Saved", "Pre-measurement"}})
    End Sub

    Protected Overrides Sub ProcessDataFileWrapper(dfw As DataFileWrapper)
        Dim bars As New ColumnSeries With {.Title = "Concentration", .FillColor = OxyColors.SteelBlue}
        For Each mode In MODES
            bars.Items.Add(New ColumnItem(dfw.Concentration(mode)))
        Next
        Series.Add(bars)
    End Sub

End Class
