Imports System.IO
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling.Channel
Imports Plot3d
Imports Xunit

''' <summary>The 3D scatter plot on a data file of eight generated particles, under Xvfb.</summary>
Public Class Plot3dTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galdera_SerNr)
    Private ReadOnly _dfw As DataFileWrapper

    Public Sub New()
        Dim df = _files.NewDataFile(_cs, 8)
        Dim file = Path.Combine(Path.GetTempPath(), "p3d_" & Guid.NewGuid().ToString("N") & ".cyz")
        _files.SaveSegmented(file, df, _files.MakeParticles(df, 8))
        _dfw = New DataFileWrapper(file, False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
    End Sub

    Private Function Axis(channel As Integer, p As ChannelData.ParameterSelector) As SingleAxis
        Return New SingleAxis(_cs.ChannelList(channel), p, _cs)
    End Function

    Friend Shared Function Descendants(Of T As Control)(c As Control) As IEnumerable(Of T)
        Return c.Controls.OfType(Of T)().Concat(c.Controls.Cast(Of Control)().SelectMany(Function(child) Descendants(Of T)(child)))
    End Function

    <Fact>
    Public Sub PlotsOnePointPerParticleOnTheChosenAxesColouredBySet()
        Using plot As New CytoScatterPlot3D()
            plot.Init(_cs, False)
            plot.SetAxis(Axis(1, ChannelData.ParameterSelector.Maximum), Axis(2, ChannelData.ParameterSelector.Total), Axis(3, ChannelData.ParameterSelector.Length))
            Dim parts = _dfw.SplittedParticles
            plot.Calculate(parts)
            Dim dots = plot.createDots(parts)
            Assert.Equal(parts.Length, dots.Length)
            Assert.Equal(Math.Log10(parts(5).ChannelData(1)(ChannelData.ParameterSelector.Maximum)), dots(5).x, 4)
            Assert.Equal(Math.Log10(parts(5).ChannelData(2)(ChannelData.ParameterSelector.Total)), dots(5).y, 4)
            Assert.Equal(Math.Log10(parts(5).ChannelData(3)(ChannelData.ParameterSelector.Length)), dots(5).z, 4)
            Assert.Equal(plot.XAxis.Channel.ID, 1)

            ' With sets, only the visible sets' particles are plotted, in the set's colour.
            Dim sets As New SetsList()
            Dim bigOnes As New gateBasedSet("big", Color.Red, _dfw)
            Dim threshold = parts(4).ChannelData(1)(ChannelData.ParameterSelector.Maximum)
            bigOnes.addGate(New RangeGate(Axis(1, ChannelData.ParameterSelector.Maximum), threshold, Single.MaxValue))
            sets.Add(bigOnes)
            plot.Sets = sets
            dots = plot.createDots(parts)
            Assert.Equal(bigOnes.Particles.Count(), dots.Length)
            Assert.True(dots.All(Function(d) d.Color.ToArgb() = Color.FromArgb(50, Color.Red).ToArgb()))

            plot.SelectParticle(parts(3))
            plot.PlotMarker()
        End Using
    End Sub

    <Fact>
    Public Sub ASinglePointStaysInTheView()
        Using plot As New ScatterPlot3D()
            Dim p = {New Point3D With {.x = 3, .y = 4, .z = 5, .Color = Color.Red}}
            plot.setDots(p)
            Assert.Equal({0.0F, 0.0F, 0.0F}, {p(0).x, p(0).y, p(0).z})
        End Using
    End Sub

    <Fact>
    Public Sub RealtimeBatchesAreScaledLikeTheFirstBatchOfTheBuffer()
        Using plot As New ScatterPlot3D()
            plot.init(False, 10, False)
            plot.addRealtimeDots({New Point3D With {.x = 0, .y = 0, .z = 0}, New Point3D With {.x = 1, .y = 1, .z = 1}})
            Dim later = {New Point3D With {.x = 0, .y = 0, .z = 0}, New Point3D With {.x = 2, .y = 2, .z = 2}}
            plot.addRealtimeDots(later)
            Assert.Equal({2.0F, 2.0F, 2.0F}, {later(1).x, later(1).y, later(1).z})
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAnAxisFromTheMenuRaisesUpdateDefinition()
        Using plot As New CytoScatterPlot3D()
            plot.Init(_cs, False)
            plot.Calculate(_dfw.SplittedParticles)
            Dim raised = 0
            AddHandler plot.updateDefinition, Sub() raised += 1
            Dim channelX = Descendants(Of ToolStrip)(plot).SelectMany(Function(t) t.Items.OfType(Of ToolStripDropDownButton)()).First(Function(b) b.Name = "ButtonChannelX")
            channelX.DropDownItems(2).PerformClick()
            Assert.Equal(1, raised)
            Assert.Equal(2, plot.XAxis.Channel.ID)
        End Using
    End Sub

    <Fact>
    Public Sub TestWindowOpensWithTheDefaultInstrument()
        Using form As New PlotTest()
            form.Show()
            Application.DoEvents()
            Dim plot = Descendants(Of CytoScatterPlot3D)(form).Single()
            Assert.Equal(Machines.Defaults(Machines.ElectronicType.Garrinor).ChannelList.Count, plot.XAxis.CytoSettings.ChannelList.Count)
            plot.Calculate(_dfw.SplittedParticles)
            Application.DoEvents()
        End Using
    End Sub

End Class
