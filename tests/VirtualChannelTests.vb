Imports System.IO
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.PlotSettings
Imports Xunit

''' <summary>Workspaces whose gates and plots use a virtual channel of the instrument's channel list.</summary>
Public Class VirtualChannelTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "vch_" & Guid.NewGuid().ToString("N"))

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>
    ''' A range gate on the first channel of the kind x, a dot plot of it against the last of the kind y: FWS and Curvature
    ''' of a curvature instrument, the halves of a dual focus channel, an HS/LS pair joined (filtered, summed).
    ''' </summary>
    <Theory>
    <InlineData(Machines.Garnetia_SerNr, GetType(VirtualFWSCurvatureChannelInfo), GetType(VirtualCurvatureChannelInfo))>
    <InlineData(Machines.MelbeVex_SerNr, GetType(VirtualDualFocusChannelInfo), GetType(VirtualDualFocusChannelInfo))>
    <InlineData(Machines.Eijsden_SerNr, GetType(VirtualLFFilteredChannelInfo), GetType(VirtualHFSummedChannelInfo))>
    Public Sub WorkspaceOnVirtualChannelsSavesAndLoadsBack(serNr As String, xKind As Type, yKind As Type)
        Directory.CreateDirectory(_dir)
        Dim cs = Machines.getCytoSettings(serNr)
        Dim df = _files.NewDataFile(cs, 10)
        Dim file = Path.Combine(_dir, "v.cyz")
        _files.SaveSegmented(file, df, _files.MakeParticles(df, 10))
        Dim dfw As New DataFileWrapper(file, False)
        Dim list = dfw.CytoSettings.ChannelList
        Dim x As New SingleAxis(list.Find(Function(c) c.ChannelInfo.GetType() Is xKind), ChannelData.ParameterSelector.Total, dfw.CytoSettings)
        Dim y As New SingleAxis(list.FindLast(Function(c) c.ChannelInfo.GetType() Is yKind), ChannelData.ParameterSelector.Maximum, dfw.CytoSettings)
        Dim v = x.GetValues(dfw).OrderBy(Function(a) a).ToArray()
        Dim ws As New Workspace(dfw)
        Dim s As New gateBasedSet("mid", Color.Red, dfw)
        s.addGate(New RangeGate(x, (v(2) + v(3)) / 2, (v(6) + v(7)) / 2))
        ws.Sets.Add(s)
        ws.Dotplots.Add(New DotPlotDefinition(x, y))
        Assert.Equal(4, s.ParticleIndices.Length)

        ws.Save(Path.Combine(_dir, "v.cws"))
        Dim back = Workspace.Load(Path.Combine(_dir, "v.cws"), dfw)
        Assert.Equal(s.ParticleIndices, back.Sets.Single().ParticleIndices)
        Dim plot = back.Dotplots.Single()
        Assert.True(plot.xAxis = x AndAlso plot.yAxis = y AndAlso x <> y)
        Assert.IsType(xKind, DirectCast(plot.xAxis, SingleAxis).Channel.ChannelInfo)
        Assert.IsType(yKind, DirectCast(plot.yAxis, SingleAxis).Channel.ChannelInfo)
        Assert.Equal(x.GetValues(dfw), plot.xAxis.GetValues(dfw))
        Assert.Equal(y.GetValues(dfw), plot.yAxis.GetValues(dfw))
    End Sub
End Class
