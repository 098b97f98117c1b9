Namespace CytoSettings

Partial Public Module Machines
    ''' <summary>
    ''' Types of cyto electronics
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ElectronicType
        ''' <summary>
        ''' None is the zero value, so an ElectronicType field that was never assigned reads as
        ''' None.
        ''' </summary>
        None
        Ruud
        V10
        Garrinor
        Hans
    End Enum

    ''' <summary>
    ''' One SolraVik unit that can be used as is for Slufter.
    ''' Using PULSE FT2DVMYAA
    ''' </summary>
    ''' <remarks></remarks>
    Public Const CAFS_SerNr As String = "CS-2017-88"
    Public Const CAFS_HardwareNr As String = "FT2DVMYAA"

    ''' <summary>
    ''' This one was also called SDV5 with serial nr : CS-2014-114, it is also the black one. But it has now a new serial nr
    ''' and uses pulse FT2DVO2JA
    ''' </summary>
    ''' <remarks></remarks>
    Public Const PUCC_SerNr As String = "CS-2017-89"
    Public Const PUCC_HardwareNr As String = "FT2DVO2JA"

    ''' <summary>
    ''' Builds the CAFS settings on top of the V10 defaults. Every field set below overrides a
    ''' default, and anything not set keeps its default value. The PMT preset arrays always hold
    ''' eight entries, whatever the number of channels.
    ''' </summary>
    Public Function CAFS() As SolraVikSetting
        Dim CytoSettings As SolraVikSetting
        CytoSettings = Defaults(ElectronicType.V10)

        CytoSettings.name = "CAFS"
        CytoSettings.SerialNumber = CAFS_SerNr
        CytoSettings.HardwareNr = CAFS_HardwareNr
        ' Channel order matters. The IIF trigger is picked by index (channels(3)), which here is
        ' "FL Yellow". Inserting or reordering entries changes the trigger channel.
        CytoSettings.channels = New channel() _
            {
                New channel("FWS L", System.Drawing.Color.Black),
                New channel("FWS R", System.Drawing.Color.Black),
                New channel("SWS", System.Drawing.Color.Blue, 2, 0, 110),
                New channel("FL Yellow", System.Drawing.Color.Yellow, 8, 0, 120),
                New channel("FL Orange", System.Drawing.Color.Orange, 3, 0, 110),
                New channel("FL Red", System.Drawing.Color.Red, 1, 0, 110)
            }

        'Set some PMT defaults
        CytoSettings.CytoUSBSettings.setPMTLevelPresets(
            {75, 55, 75, 75, 75, 75, 75, 80},
            {85, 60, 85, 85, 85, 85, 85, 90},
            {95, 65, 95, 95, 95, 95, 95, 100})

        CytoSettings.hasExternalBatterie = False
        CytoSettings.PIC.PICIIF = True
        CytoSettings.PIC.I2CExtPressure = False
        CytoSettings.PIC.DefaultSheathSpeed = 73.7
        CytoSettings.PIC.CytoSelector = False

        'This SolraVik have both an Image in Flow and Flow sensor.
        CytoSettings.hasImageAndFlow = True
        'The channel for trigger for the IIFC is set below
        CytoSettings.iif = New IIFSettings(CytoSettings.channels(3), 10.1, 0, 14.5, 170496, 12)

        'Suddenly the FL detectors got a lot more stable. So I can reduce the warming up time.
        CytoSettings.LaserWarmingUpTime = 120

        'On this solravik the voltage detectors do not seem to worl. Disable that function.
        CytoSettings.CytoUSBSettings.DisableSparePowerSensor = True
        ' CAFS, PUCC and MPIC disable both the spare and the Laser2 power sensor. Markermeer
        ' disables only the spare one, so its Laser2 flag keeps the default.
        CytoSettings.CytoUSBSettings.DisableLaser2PowerSensor = True


        CytoSettings.machineConfigurationRelease = New Serializing.Serializing.VersionTrackableClass(New Date(2018, 6, 21)) 'Sharp 77
        Return CytoSettings
    End Function

    ''' <summary>
    ''' Same layout as CAFS, but without the "FL Orange" channel and with its own sheath speed and
    ''' IIF values.
    ''' </summary>
    Public Function PUCC() As SolraVikSetting
        Dim CytoSettings As SolraVikSetting
        CytoSettings = Defaults(ElectronicType.V10)

        CytoSettings.name = "PUCC"
        CytoSettings.SerialNumber = PUCC_SerNr
        CytoSettings.HardwareNr = PUCC_HardwareNr
        ' Only five channels here. Index 3 is still "FL Yellow", which the IIF trigger uses.
        CytoSettings.channels = New channel() _
                    {
                        New channel("FWS L", System.Drawing.Color.Black),
                        New channel("FWS R", System.Drawing.Color.Black),
                        New channel("SWS", System.Drawing.Color.Blue, 2, 0, 110),
                        New channel("FL Yellow", System.Drawing.Color.Yellow, 8, 0, 120),
                        New channel("FL Red", System.Drawing.Color.Red, 1, 0, 110)
                    }

        'Set some PMT defaults
        CytoSettings.CytoUSBSettings.setPMTLevelPresets(
            {75, 55, 75, 75, 75, 75, 75, 80},
            {85, 60, 85, 85, 85, 85, 85, 90},
            {95, 65, 95, 95, 95, 95, 95, 100})

        CytoSettings.hasExternalBatterie = False
        CytoSettings.PIC.PICIIF = True
        CytoSettings.PIC.I2CExtPressure = False
        CytoSettings.PIC.DefaultSheathSpeed = 67.5
        CytoSettings.PIC.CytoSelector = False

        'This SolraVik have both an Image in Flow and Flow sensor.
        CytoSettings.hasImageAndFlow = True
        'The channel for trigger for the IIFC is set below
        CytoSettings.iif = New IIFSettings(CytoSettings.channels(3), 8.53, 0, 14.5, 170496, 11)

        'Suddenly the FL detectors got a lot more stable. So I can reduce the warming up time.
        CytoSettings.LaserWarmingUpTime = 120

        'On this solravik the voltage detectors do not seem to worl. Disable that function.
        CytoSettings.CytoUSBSettings.DisableSparePowerSensor = True
        CytoSettings.CytoUSBSettings.DisableLaser2PowerSensor = True


        CytoSettings.machineConfigurationRelease = New Serializing.Serializing.VersionTrackableClass(New Date(2018, 7, 5)) 'Sharp 81
        Return CytoSettings
    End Function

    ''' <summary>
    ''' Public constants are copied into any assembly that references them at compile time, so
    ''' changing one means those assemblies must be rebuilt.
    ''' </summary>
    Public Const MPIC_SerNr As String = "CS-2018-90"
    Public Const MPIC_HardwareNr As String = "FT2DVOXVA"
    ''' <summary>
    ''' MPIC adds an "FL Green" channel and a staining module, and it sets hasExternalPinchValve
    ''' explicitly.
    ''' </summary>
    Public Function MPIC() As SolraVikSetting
        Dim CytoSettings As SolraVikSetting
        CytoSettings = Defaults(ElectronicType.V10)

        CytoSettings.name = "MPIC"
        CytoSettings.SerialNumber = MPIC_SerNr
        CytoSettings.HardwareNr = MPIC_HardwareNr
        ' "FL Green" now sits at index 3, so the IIF trigger is FL Green here, not FL Yellow as on
        ' CAFS and PUCC.
        CytoSettings.channels = New channel() _
                                {
                        New channel("FWS L", System.Drawing.Color.Black),
                        New channel("FWS R", System.Drawing.Color.Black),
                        New channel("SWS", System.Drawing.Color.Blue, 6, 0, 110),
                        New channel("FL Green", System.Drawing.Color.Green, 2, 0, 110),
                        New channel("FL Yellow", System.Drawing.Color.Yellow, 8, 0, 120),
                        New channel("FL Orange", System.Drawing.Color.Orange, 3, 0, 110),
                        New channel("FL Red", System.Drawing.Color.Red, 1, 0, 110)
                                }

        'Set some PMT defaults
        CytoSettings.CytoUSBSettings.setPMTLevelPresets(
            {75, 75, 75, 75, 75, 55, 75, 80},
            {85, 85, 85, 85, 85, 60, 85, 90},
            {95, 95, 95, 95, 95, 65, 95, 100})

        ' Only MPIC sets this explicitly. The other machines keep the default value.
        CytoSettings.hasExternalPinchValve = False
        CytoSettings.hasExternalBatterie = False
        CytoSettings.PIC.PICIIF = True
        CytoSettings.PIC.I2CExtPressure = False
        CytoSettings.PIC.DefaultSheathSpeed = 69
        CytoSettings.PIC.CytoSelector = False

        'This SolraVik have both an Image in Flow and Flow sensor.
        CytoSettings.hasImageAndFlow = True
        'The channel for trigger for the IIFC is set below
        CytoSettings.iif = New IIFSettings(CytoSettings.channels(3), 8.53, 0, 15.7, 170496, 9)

        'Suddenly the FL detectors got a lot more stable. So I can reduce the warming up time.
        CytoSettings.LaserWarmingUpTime = 120

        'On this solravik the voltage detectors do not seem to worl. Disable that function.
        CytoSettings.CytoUSBSettings.DisableSparePowerSensor = True
        CytoSettings.CytoUSBSettings.DisableLaser2PowerSensor = True

        ' A new StainingModuleSettings is created here only, so the other machines keep whatever
        ' staining module the defaults provide.
        CytoSettings.StainingModule = New StainingModuleSettings
        ' The flush steps below add up to 40 + 60 + 15 + 15 + 30 = 160 s, on top of 60 s of
        ' priming.
        CytoSettings.StainingModule.PrimeSeconds = 60
        CytoSettings.StainingModule.FlushSeconds1 = 40
        CytoSettings.StainingModule.FlushSeconds2 = 60
        CytoSettings.StainingModule.FlushSeconds3 = 15
        CytoSettings.StainingModule.FlushSeconds4 = 15
        CytoSettings.StainingModule.FlushSeconds5 = 30
        CytoSettings.StainingModule.DyeAmount = 4
        ' 1800 s is a 30 minute incubation.
        CytoSettings.StainingModule.IncubateSeconds = 1800
        CytoSettings.StainingModule.MixDutyCycle = 25

        CytoSettings.machineConfigurationRelease = New Serializing.Serializing.VersionTrackableClass(New Date(2018, 9, 27)) 'Sharp 85
        Return CytoSettings
    End Function

    ''' <summary>
    ''' Markermeer splits SWS, FL Yellow and FL Red into LS/HS channels, giving nine channels in
    ''' total.
    ''' </summary>
    Public Function DaldavelMarkermeer() As SolraVikSetting
        Dim CytoSettings As SolraVikSetting
        CytoSettings = Defaults(ElectronicType.V10)

        CytoSettings.name = "Markermeer"
        CytoSettings.SerialNumber = DaldavelMarkerMeer_SerNr
        CytoSettings.HardwareNr = DaldavelMarkerMeer_HardwareNr
        ' No channel is passed to IIFSettings (Nothing), so reordering these does not move an IIF
        ' trigger on this machine.
        CytoSettings.channels = New channel() _
            {
                New channel("FWS L", System.Drawing.Color.Black),
                New channel("FWS R", System.Drawing.Color.Black),
                New channel("SWS LS", System.Drawing.Color.Blue, 4, 0, 110),
                New channel("SWS HS", System.Drawing.Color.Blue, 1, 0, 110),
                New channel("FL Yellow LS", System.Drawing.Color.Yellow, 5, 0, 110),
                New channel("FL Yellow HS", System.Drawing.Color.Yellow, 2, 0, 110),
                New channel("Fl Orange", System.Drawing.Color.Orange, 3, 0, 110),
                New channel("FL Red LS", System.Drawing.Color.Red, 6, 0, 110),
                New channel("FL Red HS", System.Drawing.Color.Red, 8, 0, 120)
            }

        'Set some PMT defaults
        CytoSettings.CytoUSBSettings.setPMTLevelPresets(
            {75, 55, 75, 75, 75, 75, 75, 80},
            {85, 60, 85, 85, 85, 85, 85, 90},
            {95, 65, 95, 95, 95, 95, 95, 100})

        ' I2CExtPressure and CytoSelector are not set here and keep their default values.
        CytoSettings.PIC.PICIIF = True
        CytoSettings.PIC.DefaultSheathSpeed = 67.5
        ' An external battery is paired with the InternalBattery_ExternalSupply power mode.
        CytoSettings.hasExternalBatterie = True
        CytoSettings.PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_ExternalSupply


        'This SolraVik have both an Image in Flow and Flow sensor.
        CytoSettings.hasImageAndFlow = True
        'The channel for trigger for the IIFC is set below
        CytoSettings.iif = New IIFSettings(Nothing, 8.53, 0, 16, 170496, 9)

        'Suddenly the FL detectors got a lot more stable. So I can reduce the warming up time.
        CytoSettings.LaserWarmingUpTime = 120

        'On this solravik the voltage detectors do not seem to worl. Disable that function.
        CytoSettings.CytoUSBSettings.DisableSparePowerSensor = True

        CytoSettings.machineConfigurationRelease = New Serializing.Serializing.VersionTrackableClass(New Date(2019, 3, 18))
        Return CytoSettings
    End Function

End Module
End Namespace
