Imports System.IO
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.MeasurementSettings
Imports SolraVik.PlotSettings
Imports Xunit

''' <summary>The channel types asked for by role (alignment, image focus, range gates, statistics) on a curvature instrument.</summary>
Public Class ChannelTypeTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "ctt_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galraren_SerNr)

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        If Directory.Exists(_dir) Then Directory.Delete(_dir, True)
    End Sub

    ''' <summary>Galraren's hardware pulses: FWS L (channel 1) and the others 120 high, FWS R (channel 2) fwsR high.</summary>
    Private Function Pulses(fwsR As Integer) As ChannelData_Hardware()
        Return _cs.channels.Select(Function(c, i) New ChannelData_Hardware(LogConversion.OriginalLog, Enumerable.Range(0, 30).Select(Function(x) CByte(Math.Sin(Math.PI * x / 30) * If(i = 2, fwsR, 120))).ToArray(), c, _cs, 0)).ToArray()
    End Function

    <Fact>
    Public Sub AlignmentAndImageFocusPlotsAreOnFwsLeftAndRightInBothModes()
        ' The definitions as AlignMDIItem.getAlignDef and ImageFocusMDIItem.getChannelDef build them; WorkFile
        ' makes the special plots of definitions of these names.
        For Each mode In {ChannelAccessMode.User, ChannelAccessMode.Optical_debugging}
            _cs.setChannelVisualisationMode(mode)
            Dim align As New DotPlotDefinition(New SingleAxis(_cs.getChannellistItemByType(ChannelTypesEnum.FWSL), ChannelData.ParameterSelector.IntegratedValue, _cs),
                                               New SingleAxis(_cs.getChannellistItemByType(ChannelTypesEnum.Left), ChannelData.ParameterSelector.IntegratedValue, _cs))
            Dim focus As New DotPlotDefinition(New SingleAxis(_cs.getChannellistItemByType(ChannelTypesEnum.SideScat), ChannelData.ParameterSelector.Height, _cs),
                                               New SingleAxis(_cs.getChannellistItemByType(ChannelTypesEnum.Image), ChannelData.ParameterSelector.Height, _cs))
            Assert.Equal("Total  FWS L - Total  FWS R", align.Name)
            Assert.Equal("Maximum [mV] FWS L - Maximum [mV] FWS R", focus.Name)
            Dim x = DirectCast(focus.xAxis, SingleAxis).Channel
            Assert.Equal({1, 0}, {x.HW_channel_id, x.ID}) ' as in the Optical_debugging list, where CC3WorkspaceReader takes it
        Next
        _cs.setChannelVisualisationMode(ChannelAccessMode.User)
        Assert.Equal("FWS", _cs.getChannellistItemByType(ChannelTypesEnum.Event_Length).Description)
    End Sub

    <Fact>
    Public Sub HardwareChannelAxisReadsItsOwnChannelInBothModes()
        ' CC3WorkspaceReader takes FWS R in the Optical_debugging mode (list position 1: Curvature in the user mode).
        _cs.setChannelVisualisationMode(ChannelAccessMode.Optical_debugging)
        Dim axis As New SingleAxis(_cs.getChannellistItemByType(ChannelTypesEnum.FWSR), ChannelData.ParameterSelector.Maximum, _cs)
        For Each mode In {ChannelAccessMode.User, ChannelAccessMode.Optical_debugging}
            _cs.setChannelVisualisationMode(mode)
            Dim p As New Particle(Pulses(200), 1, _cs, Nothing)
            Assert.Equal(p.ChannelData_Hardware(2)(ChannelData.ParameterSelector.Maximum), axis.GetValue(p))
            Assert.NotEqual(p.ChannelData_Hardware(1)(ChannelData.ParameterSelector.Maximum), axis.GetValue(p))
        Next
    End Sub

    <Fact>
    Public Sub ImageFocusSetsTakeTheImagedParticlesBetweenTheLimits()
        ' FWS R / FWS L maxima well below, at and well above 1; the sets read through a saved data file.
        Directory.CreateDirectory(_dir)
        Dim df = _files.NewDataFile(_cs, 3)
        Dim particles As New List(Of Particle)
        For Each r In {40, 120, 250}
            Dim ms As New MemoryStream()
            Using bmp As New Bitmap(8, 8)
                bmp.Save(ms, Imaging.ImageFormat.Png)
            End Using
            particles.Add(New ImagedParticle(Pulses(r), 100 + particles.Count, _cs, df.MeasurementSettings, ms))
        Next
        Dim file = Path.Combine(_dir, "focus.cyz")
        _files.SaveSegmented(file, df, particles)
        Dim dfw As New DataFileWrapper(file, False)
        Dim sets As New SetsList()
        For Each f In {ImageFocusSet.FocusEnum.BelowFocus, ImageFocusSet.FocusEnum.InFocus, ImageFocusSet.FocusEnum.AboveFocus}
            sets.Add(New ImageFocusSet(f, dfw, 0, 0))
        Next
        ImageFocusSet.UpdateImageFocusSets(sets, 0.8, 1.25)
        Assert.Equal({"0", "1", "2"}, sets.Select(Function(s) String.Join(",", s.ParticleIndices)))
    End Sub

    <Fact>
    Public Sub HighAndLowSensitivityChannelsOfFlRedKeepTheirName()
        Dim s = Machines.Eijsden()
        Assert.Contains("FLRed-HS by blue laser", s.ChannelList.Select(Function(w) w.Description))
        Assert.Equal("FLRed-HS by blue laser", s.getChannellistItemByType(ChannelTypesEnum.TotalFluorescence).Description)
    End Sub
End Class
