Imports CytoClus4
Imports SolraVik.CytoSettings
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling.Channel
Imports Xunit

''' <summary>Dot plot gates and the image-focus sets.</summary>
Public Class GateAndImageFocusTests

    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galdera_SerNr)

    Private Function NewAxis(channel As Integer) As SingleAxis
        Return New SingleAxis(_cs.ChannelList(channel), ChannelData.ParameterSelector.Total, _cs)
    End Function

    <Fact>
    Public Sub RangeGateMovedOnAnotherPlotWithTheSameAxisKeepsItsDirection()
        ' Each plot definition holds its own Axis objects: the gate was drawn on another plot.
        Dim gateX As New RangeGate(NewAxis(1), 10, 20)
        Dim gateY As New RangeGate(NewAxis(2), 10, 20)
        Using graph As New ZedGraphControlEx()
            Using mover = GateMover.Create(gateX, NewAxis(1), NewAxis(2), graph, Color.Red, 100)
                Assert.IsType(Of GateMover_RangeX)(mover)
            End Using
            Using mover = GateMover.Create(gateY, NewAxis(1), NewAxis(2), graph, Color.Red, 100)
                Assert.IsType(Of GateMover_RangeY)(mover)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub NewImageFocusLimitsMarkTheFocusSetsForTheDotPlots()
        ' The dot plots rebuild their cached points of a set only while it is Invalid.
        Dim sets As New SetsList()
        Dim inFocus As New ImageFocusSet(ImageFocusSet.FocusEnum.InFocus, Nothing, 0.5, 1.5)
        sets.Add(inFocus)
        ImageFocusSet.UpdateImageFocusSets(sets, 0.8, 1.2)
        Assert.Equal(0.8F, inFocus.ratioMin)
        Assert.True(inFocus.Invalid)
    End Sub
End Class
