Imports System.IO
Imports SolraVik
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.PlotSettings
Imports Xunit

''' <summary>Sets, gates, set library and workspaces on a data file of ten generated particles (growing pulses).</summary>
Public Class SetsTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "sets_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galdera_SerNr)
    Private ReadOnly _dfw As DataFileWrapper
    Private ReadOnly _x As SingleAxis
    Private ReadOnly _y As SingleAxis
    Private ReadOnly _vx As Single()
    Private ReadOnly _vy As Single()

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Dim df = _files.NewDataFile(_cs, 10)
        Dim file = Path.Combine(_dir, "sets.cyz")
        _files.SaveSegmented(file, df, _files.MakeParticles(df, 10))
        _dfw = New DataFileWrapper(file, False)
        _x = New SingleAxis(_cs.ChannelList(1), ChannelData.ParameterSelector.Maximum, _cs)
        _y = New SingleAxis(_cs.ChannelList(1), ChannelData.ParameterSelector.Total, _cs)
        _vx = _dfw.SplittedParticles.Select(Function(p) p.ChannelData(1)(ChannelData.ParameterSelector.Maximum)).ToArray()
        _vy = _dfw.SplittedParticles.Select(Function(p) p.ChannelData(1)(ChannelData.ParameterSelector.Total)).ToArray()
        For i = 1 To 9 ' the generated pulses grow, so both values rise with the index
            Assert.True(_vx(i) > _vx(i - 1) AndAlso _vy(i) > _vy(i - 1))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    Private Shared Function Mid(v As Single(), i As Integer) As Single
        Return (v(i) + v(i + 1)) / 2
    End Function

    Private Function GateSet(name As String, g As Gate) As gateBasedSet
        Dim s As New gateBasedSet(name, Color.Red, _dfw)
        s.addGate(g)
        Return s
    End Function

    ''' <summary>x between particles 2|3 and 6|7: particles 3 to 6.</summary>
    Private Function RectA() As RectangleGate
        Return New RectangleGate(_x, _y, Mid(_vx, 2), Mid(_vx, 6), _vy(0) - 1, _vy(9) + 1)
    End Function

    ''' <summary>x between particles 4|5 and 8|9: particles 5 to 8.</summary>
    Private Function RangeB() As RangeGate
        Return New RangeGate(_x, Mid(_vx, 4), Mid(_vx, 8))
    End Function

    Private Sub AssertIndices(expected As Integer(), s As CytoSet)
        Assert.Equal(expected, s.ParticleIndices)
        Dim tested = Enumerable.Range(0, 10).Where(Function(i) s.TestSingleParticle(_dfw.SplittedParticles(i))).ToArray()
        Assert.Equal(expected, tested)
    End Sub

    <Fact>
    Public Sub RectanglePolygonAndRangeGatesSelectTheParticlesInside()
        AssertIndices({3, 4, 5, 6}, GateSet("rect", RectA()))
        ' A box round particles 2..5 with a notch cut from the top that holds particle 4
        Dim x0 = Mid(_vx, 1), x1 = Mid(_vx, 5), y0 = Mid(_vy, 1), y1 = Mid(_vy, 5)
        Dim a = Mid(_vx, 3), c = Mid(_vx, 4), b = Mid(_vy, 3)
        Dim pts As New List(Of PointF) From {New PointF(x0, y0), New PointF(x0, y1), New PointF(a, y1), New PointF(a, b), New PointF(c, b), New PointF(c, y1), New PointF(x1, y1), New PointF(x1, y0)}
        AssertIndices({2, 3, 5}, GateSet("poly", New PolygonGate(_x, _y, pts)))
        AssertIndices({2, 3, 4}, GateSet("range", New RangeGate(_x, Mid(_vx, 1), Mid(_vx, 4))))
        AssertIndices({}, New gateBasedSet("no gate", Color.Red, _dfw))
    End Sub

    <Fact>
    Public Sub CombinedOrAndRemainingSetsHoldTheRightParticles()
        Dim sa = GateSet("A", RectA()), sb = GateSet("B", RangeB())
        AssertIndices({3, 4, 5, 6, 7, 8}, New combinedSet("A+B", Color.Blue, sa, sb, SetsCombinationType.Plus, _dfw, -1, True))
        AssertIndices({5, 6}, New combinedSet("A&B", Color.Blue, sa, sb, SetsCombinationType.Intersection, _dfw, -1, True))
        AssertIndices({3, 4}, New combinedSet("A-B", Color.Blue, sa, sb, SetsCombinationType.Minus, _dfw, -1, True))
        AssertIndices({3, 4, 5, 6, 7, 8}, New OrSet("A or B", Color.Blue, New List(Of CytoSet) From {sa, sb}, _dfw, False))
        Dim sets As New SetsList From {New DefaultSet(_dfw, Color.Gray, 0, True), sa, sb}
        AssertIndices({0, 1, 2, 9}, New UnassignedParticlesSet(sets, Color.Black, _dfw, -1, True))
    End Sub

    ''' <summary>Passes each particle to FilterProcessors, one per set, each collecting what passes.</summary>
    Private Class Collector
        Implements IParticleProcessor
        Public ReadOnly Got As New List(Of Integer)
        Public Finished As Boolean
        Public Sub ProcessParticle(p As Particle) Implements IParticleProcessor.ProcessParticle
            Got.Add(p.Index)
        End Sub
        Public Sub Finish() Implements IParticleProcessor.Finish
            Finished = True
        End Sub
    End Class

    Private Class Fan
        Implements IParticleProcessor
        Public ReadOnly Targets As New List(Of IParticleProcessor)
        Public Sub ProcessParticle(p As Particle) Implements IParticleProcessor.ProcessParticle
            Targets.ForEach(Sub(t) t.ProcessParticle(p))
        End Sub
        Public Sub Finish() Implements IParticleProcessor.Finish
            Targets.ForEach(Sub(t) t.Finish())
        End Sub
    End Class

    <Fact>
    Public Sub ExclusiveSetsLeaveNoParticleInTwoSets()
        Dim sa = GateSet("A", RectA()), sb = GateSet("B", RangeB())
        Dim sets As New SetsList From {New DefaultSet(_dfw, Color.Gray, 0, True), sa, sb}
        sets.ExclusiveSets = True
        ' Through the particle pipeline of the export
        Dim ca As New Collector, cb As New Collector, fan As New Fan
        fan.Targets.Add(New FilterProcessor(sa, ca))
        fan.Targets.Add(New FilterProcessor(sb, cb))
        Dim pipeline As New ExclusiveSetsProcessor(sets, fan)
        For Each p In _dfw.SplittedParticles
            pipeline.ProcessParticle(p)
        Next
        pipeline.Finish()
        Assert.Equal({3, 4, 5, 6}, ca.Got)
        Assert.Equal({7, 8}, cb.Got)
        Assert.True(ca.Finished AndAlso cb.Finished)
        ' As the application recalculates the sets, in list order
        Dim earlier As New List(Of Integer())
        For Each g In sets.OfType(Of gateBasedSet)()
            g.CalculateExclusiveParticleIndices(earlier)
            earlier.Add(g.ParticleIndices)
        Next
        Assert.Equal({3, 4, 5, 6}, sa.ParticleIndices)
        Assert.Equal({7, 8}, sb.ParticleIndices)
    End Sub

    <Fact>
    Public Sub PercentageAndConcentrationOfASet()
        Dim sa = GateSet("A", RectA())
        Assert.Equal(0.4, sa.Percentage, 6)
        ' The file: 10 particles in 10 s at 2 µL/s
        Assert.Equal(10 / 20 * 0.4, sa.Concentration(ConcentrationModeEnum.cytometer), 6)
        Assert.Equal(sa.ParticleIndices.Select(Function(i) 100 + i), sa.ParticleIDs)
    End Sub

    Private Function SampleSets() As SetsList
        Dim ratio As New RatioAxis(_x, _y) With {.isLog = True}
        Dim sets As New SetsList With {.ExclusiveSets = True}
        sets.Add(New DefaultSet(_dfw, Color.Gray, 0, True))
        Dim sa = GateSet("A", RectA())
        sa.addGate(New RangeGate(ratio, -1000, 1000))
        sets.Add(sa)
        sets.Add(GateSet("B", RangeB()))
        sets.Add(GateSet("P", New FreeFormGate(_x, _y, New List(Of PointF) From {New PointF(0, 0), New PointF(Mid(_vx, 1), 0), New PointF(Mid(_vx, 1), 1.0E+9F)})))
        Dim both As New OrSet(New List(Of CytoSet) From {sets(1), sets(2)}, True)
        sets.Add(both)
        sets.Add(New combinedSet("both minus P", Color.Green, both, sets(3), SetsCombinationType.Minus))
        sets.Add(New UnassignedParticlesSet(sets, Color.Black))
        For Each s In sets
            s.datafile = _dfw
        Next
        Return sets
    End Function

    Private Sub AssertSameSets(expected As SetsList, actual As SetsList)
        Assert.Equal(expected.ExclusiveSets, actual.ExclusiveSets)
        Assert.Equal(expected.Select(Function(s) s.GetType().Name & "|" & s.Name & "|" & s.ListID & "|" & s.colorOfSet.ToArgb() & "|" & s.ChildOnly),
                     actual.Select(Function(s) s.GetType().Name & "|" & s.Name & "|" & s.ListID & "|" & s.colorOfSet.ToArgb() & "|" & s.ChildOnly))
        For i = 0 To expected.Count - 1
            actual(i).datafile = _dfw
            Assert.Equal(expected(i).ParticleIndices, actual(i).ParticleIndices)
            Dim g = TryCast(expected(i), gateBasedSet)
            If g IsNot Nothing Then
                Dim h = DirectCast(actual(i), gateBasedSet)
                Assert.Equal(g.allGates.Count, h.allGates.Count)
                For k = 0 To g.allGates.Count - 1
                    Assert.Equal(g.allGates(k).Type, h.allGates(k).Type)
                    Assert.True(h.allGates(k).HasAxis(_x, _y) = g.allGates(k).HasAxis(_x, _y))
                    Assert.Equal(g.allGates(k).GetOutline(_x, _y), h.allGates(k).GetOutline(_x, _y))
                Next
            End If
        Next
    End Sub

    <Fact>
    Public Sub SetLibraryXmlRoundTripGivesTheSameSets()
        Dim sets = SampleSets()
        Assert.Equal({2, 9}, sets(6).ParticleIndices) ' P holds 0 and 1, A and B 3 to 8
        Dim file = Path.Combine(_dir, "library.xml")
        SetsList.XmlSerialize(sets, _cs, file)
        Dim back = SetsList.XmlDeSerialize(_cs, file)
        sets.RemoveAt(0) ' the default set is not written
        AssertSameSets(sets, back)
        Assert.True(DirectCast(DirectCast(back(0), gateBasedSet).allGates(1), RangeGate).Axis.isLog)
    End Sub

    <Fact>
    Public Sub SetLibraryWithAnUnknownChannelFailsToLoad()
        Dim libFile = Path.Combine(_dir, "library.xml")
        SetsList.XmlSerialize(SampleSets(), _cs, libFile)
        File.WriteAllText(libFile, File.ReadAllText(libFile).Replace("Channel=""" & _cs.ChannelList(1).ChannelInfo.name & """", "Channel=""no such channel"""))
        Assert.Throws(Of SolraVikDoesNotHaveThisChannelException)(Function() SetsList.XmlDeSerialize(_cs, libFile))
    End Sub

    <Fact>
    Public Sub DuplicatedSetGetsItsOwnListID()
        Dim sets = SampleSets()
        Dim copy = sets(1).Clone()
        copy.Name = "A (Copy)"
        DirectCast(copy, gateBasedSet).deleteGate(_x, _y)
        sets.Add(copy)
        Assert.Equal(sets.Count, sets.Select(Function(s) s.ListID).Distinct().Count())
        Assert.Equal(2, DirectCast(sets(1), gateBasedSet).allGates.Count)
        Assert.Same(sets(1), sets.FindSetByName("A"))
    End Sub

    <Fact>
    Public Sub WorkspaceSavedAndLoadedGivesTheSameSetsAndPlots()
        Dim ws As New Workspace(_dfw)
        For Each s In SampleSets()
            ws.Sets.Add(s)
        Next
        ws.Sets.ExclusiveSets = True
        ws.Dotplots.Add(New DotPlotDefinition(_x, _y))
        ws.HistogramPlots.Add(New HistPlotDefinition(_y) With {.NumberOfBins = 64, .LogScale = True})
        Dim file = Path.Combine(_dir, "ws.cws")
        ws.Save(file)
        Dim back = Workspace.Load(file, _dfw)
        AssertSameSets(ws.Sets, back.Sets)
        Assert.Same(_dfw, back.Sets(3).datafile)
        Assert.True(back.Dotplots.Single().xAxis = _x AndAlso back.Dotplots.Single().yAxis = _y)
        Assert.True(back.Dotplots.Single().xAxis <> _y)
        Assert.True(back.HistogramPlots.Single().Axis = _y)
        Assert.Equal(64, back.HistogramPlots.Single().NumberOfBins)
        Assert.True(back.HistogramPlots.Single().LogScale)
    End Sub
    ''' <summary>A CytoComp 3 workspace: sets of the instrument, exclusive flag, one preset plot (FWS length vs total) with a rectangle and an x-range gate.</summary>
    Private Function WriteCC3Workspace(gateTypeA As String, lo As Double, hi As Double, ylo As Double) As String
        Dim ds As New DataSet("Workspace")
        Dim dev = ds.Tables.Add(Machines.Galdera_SerNr)
        dev.Columns.Add("name")
        dev.Columns.Add("color")
        dev.Rows.Add("Default (all)", "DarkGray")
        dev.Rows.Add("SetA", "Red")
        dev.Rows.Add("SetB", "Blue")
        Dim ex = ds.Tables.Add("EXCLUSIVE")
        ex.Columns.Add("exclusive", GetType(Boolean))
        ex.Rows.Add(True)
        Dim plot = ds.Tables.Add("type FWS-LEN")
        plot.Columns.Add("xlabel")
        plot.Columns.Add("ylabel")
        plot.Columns.Add("xlog", GetType(Boolean))
        plot.Columns.Add("ylog", GetType(Boolean))
        plot.Rows.Add("FWS length", "FWS total", False, True)
        For Each t In {ds.Tables.Add("FWS-LEN,SetA"), ds.Tables.Add("FWS-LEN,SetB")}
            t.Columns.Add("type")
            t.Columns.Add("x", GetType(Double))
            t.Columns.Add("y", GetType(Double))
        Next
        ds.Tables("FWS-LEN,SetA").Rows.Add(gateTypeA, lo, ylo)
        ds.Tables("FWS-LEN,SetA").Rows.Add(gateTypeA, hi, 1.0E+30)
        ds.Tables("FWS-LEN,SetB").Rows.Add("HOR", lo, 0)
        ds.Tables("FWS-LEN,SetB").Rows.Add("HOR", hi, 0)
        Dim file = Path.Combine(_dir, "cc3.xml")
        ds.WriteXml(file, XmlWriteMode.WriteSchema)
        Return file
    End Function

    <Fact>
    Public Sub CC3WorkspaceXmlImportsItsSets()
        Dim fws = _cs.getChannellistItemByType(ChannelTypesEnum.FWS)
        Dim len = _dfw.SplittedParticles.Select(Function(p) p.ChannelData(fws.ID)(ChannelData.ParameterSelector.Length)).ToArray()
        Dim tot = _dfw.SplittedParticles.Select(Function(p) p.ChannelData(fws.ID)(ChannelData.ParameterSelector.Total)).ToArray()
        Dim lo = len(2) - 0.5, hi = len(6) + 0.5, ylo = tot(4) - 0.5
        Dim inRange = Enumerable.Range(0, 10).Where(Function(i) lo <= len(i) AndAlso len(i) <= hi).ToArray()
        Dim inRect = inRange.Where(Function(i) tot(i) >= ylo).ToArray()
        Assert.NotEmpty(inRect)
        Assert.NotEqual(inRange.Length, inRect.Length)
        Assert.NotEqual(10, inRange.Length)
        Dim file = WriteCC3Workspace("RECT", lo, hi, ylo)

        Dim ws = Workspace.Load(file, _dfw)
        Assert.Equal(Machines.Galdera_SerNr, ws.OriginalMachine)
        Assert.True(ws.Sets.ExclusiveSets)
        Assert.Equal({"Default (all)", "SetA", "SetB"}, ws.Sets.Select(Function(s) s.Name))
        Assert.Equal(Color.Red, ws.Sets(1).colorOfSet)
        Assert.Equal(Enumerable.Range(0, 10), ws.Sets(0).ParticleIndices)
        Assert.Equal(inRect, ws.Sets(1).ParticleIndices)
        Assert.Equal(inRange, ws.Sets(2).ParticleIndices)
        Dim plotDef = ws.Dotplots.Single()
        Assert.True(plotDef.xAxis = New SingleAxis(fws, ChannelData.ParameterSelector.Length, _cs))
        Assert.True(plotDef.yAxis.isLog AndAlso Not plotDef.xAxis.isLog)
    End Sub

    <Fact>
    Public Sub CC3WorkspaceWithAnUpperCaseExtensionLoads()
        Dim upper = Path.Combine(_dir, "CC3UPPER.XML")
        File.Move(WriteCC3Workspace("RECT", 0, 1.0E+30, 0), upper)
        Dim ws = Workspace.Load(upper, _dfw)
        Assert.Equal({"Default (all)", "SetA", "SetB"}, ws.Sets.Select(Function(s) s.Name))
    End Sub

    <Fact>
    Public Sub CC3WorkspaceWithAnUnknownGateTypeFails()
        Dim file = WriteCC3Workspace("ELLIPSE", 1, 2, 0)
        Assert.Throws(Of CC3WorkspaceReader.GateNotSupportedException)(Function() New CC3WorkspaceReader(file, _dfw))
    End Sub

    <Fact>
    Public Sub PlotNamesAreTheOnesTheApplicationSelectsSpecialPlotsBy()
        Dim cs = Machines.Galraren()
        cs.setChannelVisualisationMode(ChannelAccessMode.Optical_debugging)
        Dim fwsl = cs.getChannellistItemByType(ChannelTypesEnum.FWSL), fwsr = cs.getChannellistItemByType(ChannelTypesEnum.FWSR)
        Assert.Equal("Total  FWS L - Total  FWS R", New DotPlotDefinition(New SingleAxis(fwsl, ChannelData.ParameterSelector.Total, cs), New SingleAxis(fwsr, ChannelData.ParameterSelector.Total, cs)).Name)
        Assert.Equal("Maximum [mV] FWS L - Maximum [mV] FWS R", New DotPlotDefinition(New SingleAxis(fwsl, ChannelData.ParameterSelector.Maximum, cs), New SingleAxis(fwsr, ChannelData.ParameterSelector.Maximum, cs)).Name)
    End Sub
End Class
