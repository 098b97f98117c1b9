Imports SolraVik.CytoSettings
Imports SolraVik.Calibration.SamplePump
Imports Xunit

Public Class SettingsTests

    <Fact>
    Public Sub LookupBySerialAndHardwareNumber()
        Assert.Equal("Galdera", Machines.getCytoSettings(Machines.Galdera_SerNr).name)
        Assert.Equal(Machines.Galdera_SerNr, Machines.getCytoSettings(Machines.Galdera_HardwareNr).SerialNumber)
        ' The lookup names an instrument under another name than its preset.
        Assert.Equal("Lotty", Machines.getCytoSettings(Machines.Zalvibex_HardwareNr).name)
        Dim unknown = Machines.getCytoSettings(" NO-SUCH-UNIT ")
        Assert.Equal("CS-0000-00", unknown.SerialNumber)
        Assert.False(unknown.hasFJDataElectronics)
    End Sub

    <Fact>
    Public Sub DefaultsDependOnTheElectronics()
        Dim v10 = Machines.Defaults(Machines.ElectronicType.V10)
        Assert.True(v10.hasFJDataElectronics)
        Assert.True(v10.hasaPIC)
        Assert.False(v10.EnableHardwareConcentration)
        Assert.Equal(DirectCast(digitalOutput.DI_Type.PinchValveBypass, Object), v10.digitalOutputs(0).type)
        Dim garrinor = Machines.Defaults(Machines.ElectronicType.Garrinor)
        Assert.False(garrinor.hasaPIC)
        Assert.True(garrinor.EnableHardwareConcentration)
    End Sub

    <Fact>
    Public Sub ChannelListJoinsCurvatureChannelsInTheUserMode()
        Dim s = Machines.Galraren()
        Assert.Equal({"FWS", "Curvature", "SWS", "FL Yellow", "FL Orange", "FL Red"}, s.ChannelList.Select(Function(w) w.Description).ToArray())
        Assert.Equal(Enumerable.Range(0, 6), s.ChannelList.Select(Function(w) w.ID))
        Assert.Equal(1, s.getChannellistItemByType(ChannelTypesEnum.FWSL).HW_channel_id) ' not in the list: the hardware channel
        Assert.Equal(4, s.getChannellistItemByType(ChannelTypesEnum.FLYellow).HW_channel_id)

        s.setChannelVisualisationMode(ChannelAccessMode.Optical_debugging)
        Assert.Equal(1, s.getChannellistItemByType(ChannelTypesEnum.FWSL).HW_channel_id)
        Assert.Equal(6, s.ChannelList.Count)
        Assert.True(s.ChannelList.All(Function(w) w.IsHWChannel))
    End Sub

    <Fact>
    Public Sub DualFocusChannelIsSplitInHalves()
        Dim halves = Machines.Melravan_Ralsaren().ChannelList.Where(Function(w) w.Description.StartsWith("FL Red ")).ToList()
        Assert.Equal({"FL Red left", "FL Red right"}, halves.Select(Function(w) w.Description))
        Assert.Equal(VirtualChannelInfo.VirtualChannelType.DualFocusLeft, halves(0).VirtualChannelType)
    End Sub

    <Fact>
    Public Sub HighAndLowSensitivityPairPointsAtItsHardwareChannels()
        ' Eijsden: "SWS HS" is channel 3, "SWS LS" channel 9.
        Dim list = Machines.Eijsden().ChannelList
        Dim summed = list.Single(Function(w) w.Description = "SWS-HS by blue laser")
        Dim filtered = list.Single(Function(w) w.Description = "SWS-LS by blue laser")
        Assert.Equal(3, summed.ChannelInfo.HF_HardwareChannelIndex)
        Assert.Equal(9, summed.ChannelInfo.LF_HardwareChannelIndex)
        Assert.Equal(9, filtered.HW_channel_id)
    End Sub

    <Fact>
    Public Sub ChannelTypeNumbersOfTheDefaultDotPlots()
        Dim s = Machines.Galdera()
        Assert.Equal({"FWS", "SWS", "FL Red", "FL Orange", "FL Yellow"},
                     {1, 4, 5, 6, 7}.Select(Function(t) s.getChannellistItemByType(CType(t, ChannelTypesEnum)).Description))
    End Sub

    <Fact>
    Public Sub MillivoltTableInvertsTheByteCoding()
        ' Reference 2.5 V over 65536 steps; 1000 is coded as 159 (log) and as 250 (linear, shift 2).
        Dim s = Machines.Defaults(Machines.ElectronicType.Garrinor)
        Dim logged = s.mV_lookupNew(SolraVik.MeasurementSettings.LogConversion.OriginalLog)
        Assert.Equal(992 * 2500.0 / 65536, logged(SolraVik.Data.Generator.OriginalLogConversion(1000)), 3)
        Dim linear = s.mV_lookupNew(SolraVik.MeasurementSettings.LogConversion.Linear8Bit_shifted_2)
        Assert.Equal(1000 * 2500.0 / 65536, linear(SolraVik.Data.Generator.Convert8BitLinear_Shift(1000, 2)), 3)
    End Sub

    <Fact>
    Public Sub SettingsSaveAndLoadBack()
        Dim path = IO.Path.GetTempFileName()
        Try
            Dim s = Machines.Galdera()
            Dim count = s.ChannelList.Count
            SolraVik.Serializing.SaveToFile(path, s)
            Dim back = SolraVik.Serializing.loadFromFile(Of SolraVikSetting)(path)
            Assert.Equal(s.SerialNumber, back.SerialNumber)
            Assert.Equal(s.channels.Select(Function(c) c.name), back.channels.Select(Function(c) c.name))
            Assert.Equal(count, back.ChannelList.Count)
            Assert.False(back.machineConfigurationRelease.needsUpgrade(s.machineConfigurationRelease))
        Finally
            IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub DCSamplePumpCalibrationAndItsAge()
        ' 10 rounds of 5 µL; one round takes 1 s at speed byte 200 and 2 s at 228.
        Dim points = {New DCSamplePumpHallMeasurements(0, 0), New DCSamplePumpHallMeasurements(200, 1.0), New DCSamplePumpHallMeasurements(228, 2.0)}
        Dim pump As New DCSamplePump(10, 50, Date.Now.AddDays(-400), points)
        Assert.True(pump.IsReallyCalibrated)
        Assert.Equal(5.0 / 56, pump.Constante, 6)
        Assert.Equal(0.0, pump.getFlowSpeed(0))

        Dim m As New SolraVik.MeasurementSettings.Measurement() With {.CytoSettings = Machines.Defaults(Machines.ElectronicType.V10)}
        m.CytoSettings.DCSamplePump = pump
        Assert.NotEqual("", sensorChecks.SamplePumpCalibrationOK(m))
        m.CytoSettings.DCSamplePump = New DCSamplePump(10, 50, Date.Now, points)
        Assert.Equal("", sensorChecks.SamplePumpCalibrationOK(m))
    End Sub

End Class
