''' <summary>
''' Drives a 3D scatter plot control: on load it sets up the plot with default machine settings, one
''' button fills it with random dots, and the other plots a chosen .CYZ file's particles.
''' </summary>
Public Class PlotTest

    Dim _dfw As SolraVik.Data.DataFileWrapper

    Private Sub PlotTest_Load(sender As Object, e As EventArgs) Handles Me.Load
        CytoScatterPlot3D1.Init(SolraVik.CytoSettings.Machines.Defaults(SolraVik.CytoSettings.Machines.ElectronicType.Garrinor), False)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        CytoScatterPlot3D1.ScatterPlot3D1.createRandomDots()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim OpenFileDialog As New OpenFileDialog() With {.Filter = "Solravik datafiles|*.CYZ"}
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            _dfw = New SolraVik.Data.DataFileWrapper(OpenFileDialog.FileName, True)
            ' Re-initialises with the file's own settings before Calculate, replacing the defaults
            ' set on load.
            CytoScatterPlot3D1.Init(_dfw.CytoSettings, False)
            CytoScatterPlot3D1.Calculate(_dfw.SplittedParticles)
        End If
    End Sub
End Class
