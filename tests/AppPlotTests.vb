Imports System.Windows.Forms
Imports CytoClus4
Imports SolraVik.CytoSettings
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.PlotSettings
Imports Xunit

''' <summary>The application's plot list and the pulse plot settings.</summary>
Public Class AppPlotTests

    ''' <summary>A list source giving fixed definitions, as the presets and the often-used plots do.</summary>
    Private Class FixedPlots
        Inherits ctrlPlotListBox.PlotListBoxDataProvider
        Private ReadOnly _defs As List(Of DotPlotDefinition)
        Public Sub New(defs As List(Of DotPlotDefinition))
            _defs = defs
        End Sub
        Public Overrides Sub init(machineInfo As SolraVikSetting)
        End Sub
        Public Overrides ReadOnly Property Definitions As List(Of DotPlotDefinition)
            Get
                Return _defs
            End Get
        End Property
        Public Overrides ReadOnly Property StringList As List(Of String)
            Get
                Return _defs.Select(Function(d) d.Name).ToList()
            End Get
        End Property
    End Class

    <Fact>
    Public Sub PlotListGivesThePlotOfTheChosenRowWhenAnEntryIsLeftOut()
        Dim cs = Machines.getCytoSettings(Machines.Galdera_SerNr)
        ' an often-used plot of another instrument, on a channel this one lacks
        Dim other = Machines.getCytoSettings(Machines.Garnetia_SerNr)
        Dim foreign = other.ChannelList.First(Function(c) cs.getChannellistItem(c) Is Nothing)
        Dim shown = cs.ChannelList.Where(Function(c) c.ChannelInfo IsNot Nothing AndAlso c.ChannelInfo.visible).ToList()
        Dim leftOut As New DotPlotDefinition(New SingleAxis(foreign, ChannelData.ParameterSelector.PeakValue, other), New SingleAxis(other.ChannelList(0), ChannelData.ParameterSelector.PeakValue, other))
        Dim wanted As New DotPlotDefinition(New SingleAxis(shown(0), ChannelData.ParameterSelector.PeakValue, cs), New SingleAxis(shown(1), ChannelData.ParameterSelector.PeakValue, cs))
        Using list As New ctrlPlotListBox(cs, New FixedPlots(New List(Of DotPlotDefinition) From {leftOut, wanted}))
            Dim box = CType(list.Controls.Find("ListBox1", True).Single(), ListBox)
            Assert.Equal({wanted.Name}, box.Items.Cast(Of String)())
            Dim picked As DotPlotDefinition = Nothing
            AddHandler list.PlotSelected, Sub(d) picked = d
            box.SelectedIndex = 0
            Assert.Same(wanted, picked)
        End Using
    End Sub

    <Fact>
    Public Sub OftenUsedPlotsWithEqualCountsAreAllListed()
        Dim cs = Machines.getCytoSettings(Machines.Galdera_SerNr)
        Dim shown = cs.ChannelList.Where(Function(c) c.ChannelInfo IsNot Nothing AndAlso c.ChannelInfo.visible).ToList()
        Dim oldDir = SolraVik.Dirs.stdSettingsDirPath
        SolraVik.Dirs.stdSettingsDirPath = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(SolraVik.Dirs.stdSettingsDirPath)
        Try
            Dim popular As New ctrlPlotListBox.PopularPlots()
            Dim used = Enumerable.Range(0, 5).Select(Function(i) New DotPlotDefinition(New SingleAxis(shown(0), ChannelData.ParameterSelector.PeakValue, cs), New SingleAxis(shown(1), CType(i, ChannelData.ParameterSelector), cs))).ToList()
            For Each d In used
                popular.countThisPlot(d)
            Next
            ' each used once: the last three as recent plots, then all five by count
            Assert.Equal(used.Select(Function(d) d.Name).OrderBy(Function(n) n), popular.Definitions.Select(Function(d) d.Name).OrderBy(Function(n) n))
        Finally
            IO.Directory.Delete(SolraVik.Dirs.stdSettingsDirPath, True)
            SolraVik.Dirs.stdSettingsDirPath = oldDir
        End Try
    End Sub

    <Fact>
    Public Sub PulsePlotSettingsScaleInInchesAndTurnTheLengthsLabelOff()
        Dim props As New PulseGraphProps()
        Dim pane As New ZedGraph.GraphPane()
        Dim label As New ZedGraph.TextObj("Length: 12", 0.02, 0.02)
        props.Basedimension = 6
        props.ShowLLabel = True
        ' the particle viewer applies its settings again on each particle shown
        props.ApplySettingsToGraphPane(pane, label)
        props.ApplySettingsToGraphPane(pane, label)
        ' ZedGraph takes the base dimension in inches: 6 cm
        Assert.Equal(6 / 2.54, pane.BaseDimension, 3)
        props.ShowLLabel = False
        props.ApplySettingsToGraphPane(pane, label)
        Assert.DoesNotContain(label, pane.GraphObjList)
    End Sub

End Class
