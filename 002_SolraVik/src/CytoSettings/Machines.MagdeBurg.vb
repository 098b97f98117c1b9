' Builds fixed settings presets for individual instruments. Each function takes a fresh result of
' Defaults(ElectronicType.Garrinor), overwrites selected fields of that SolraVikSetting, and
' returns it by assigning it to the function name. Order matters in two places: s.channels is
' filled before the IIFSettings constructor reads s.channels(3), and s.PIC is replaced with a new
' PICSettings before its flags are set. The functions share no mutable state; serial and hardware
' numbers come from module members named after each preset. The last three presets never touch
' PIC, IIF or digital outputs, so those keep whatever Defaults supplies.
Imports System.Drawing

Namespace CytoSettings
    Partial Public Module Machines

        ''' <summary>
        ''' This function returns the settings of the SolraVik magde burg 1
        ''' </summary>
        Public Function MagdeBurg1() As SolraVikSetting

            ' Every preset starts from the Garrinor defaults and overrides fields one by one, so
            ' any field not assigned below keeps its default value. The digitalOutputs and
            ' CytoUSBSettings objects written to later are not created in this function.
            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "MagdeBurg1"

            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2
            ' channel(6) is an upper bound, so the array holds seven channels at indices 0 to 6.
            ' Trigger1, FWS R and FWS L use the five-argument constructor. SWS through FL Red use
            ' the seven-argument form, whose fifth argument matches the channel's own index (3, 4,
            ' 5, 6). Index 3 is SWS, and that object is what the IIFSettings call below receives.
            s.channels = New channel(6) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS R", 130, Color.Black, True, False), New channel("FWS L", 132, Color.Black, True, False), New channel("SWS", 134, Color.Blue, True, 3, 0, 120), New channel("FL Yellow", 136, Color.Yellow, True, 4, 0, 120), New channel("FL Orange", 138, Color.Orange, True, 5, 0, 120), New channel("FL Red", 140, Color.Red, True, 6, 0, 110)}
            s.hasCurvature = True


            'Hardware
            s.SerialNumber = MagdeBurg1_SerNr
            ' Serial and hardware numbers are module members read by name, so each preset depends
            ' on its own pair existing.
            s.HardwareNr = MagdeBurg1_HardwareNr


            'PIC settings
            s.setHasPic(True)
            ' setHasPic(True) runs first. The PIC object is then replaced outright, so every PIC
            ' flag set below lands on this new instance rather than on the one Defaults produced.
            s.PIC = New PICSettings
            s.PIC.ConcentrationCounter = True
            ' This flag belongs to s, not to s.PIC. It is turned off even though the PIC's
            ' ConcentrationCounter above is on.
            s.EnableHardwareConcentration = False
            s.PIC.I2C = True
            s.PIC.I2CAbsPressure = True
            s.PIC.I2CDiffPressure = True
            s.PIC.HallSensor = True
            s.PIC.I2CPMTLevelControl = True
            s.PIC.I2CSheathPump = True
            s.PIC.I2CTemp_Sheath = True
            s.PIC.I2CTemp_PMT = True
            s.PIC.I2CTemp_Laser = True
            ' This value is per instrument: MagdeBurg2 uses 60, Tartu 60.4, MarseilleII 61.2 and
            ' MarseilleIII 67.5.
            s.PIC.DefaultSheathSpeed = 72.5
            s.PIC.TurnOnTimer = True
            s.PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal
            s.PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_noExternalSupply
            s.PIC.PowerSaveMode = PICSettings.PowerSaveModeEnum.direct
            s.PIC.I2CFTDIPowerSwitch = True

            'Water sensor
            s.PIC.WaterSensor = True
            ' Three settings go together for water detection: the PIC flag, the connection kind on
            ' s, and hasWaterDetectionSensor on the next line.
            s.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect

            s.hasWaterDetectionSensor = True


            'DC Pump
            s.hasDCSamplePump = True
            ' Every PIC-based preset in this module builds the DC sample pump with the same three
            ' arguments.
            s.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New System.DateTime(1990, 1, 1), 0.00007)

            'digital outputs:
            s.digitalOutputs(0).name = "Bypass PinchValve"
            ' Only outputs 0, 5 and 6 are renamed and retyped; the rest keep their Defaults
            ' entries. These indexes must already exist in the array that Defaults provides.
            s.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            s.digitalOutputs(0).Visible = False
            ' Output 0 is hidden from view, but hasBypassPinchValve still reports the valve as
            ' present.
            s.hasBypassPinchValve = True
            s.digitalOutputs(6).name = "DSP setup"
            s.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            s.digitalOutputs(5).name = "DSP reset"
            s.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            s.hasVref = True

            ' The last argument evaluates to 115200 * 4 = 460800. The literals 1280S and 1024S are
            ' Short and 170496UI is UInteger, matching the constructor's parameter types. Because
            ' s.channels(3) passes the channel object itself, reordering the array above changes
            ' which channel IIFSettings receives.
            s.iif = New IIFSettings(0, 0, 0, 0, 1280S, 1024S, True, False, 0, True, True, s.channels(3), True, 170496UI, 0.67, 115200 * 4)

            ' Every preset with an IIFSettings block sets this same minimum DSP version string.
            s.iif.minimumRequiredDSPVersion = "20110223"
            s.DSPRecognizeString = "USB Serial Port (COM"
            s.DSPRS232FTDICode = "FTFBXH0P"
            ' The FTDI code on the previous line is stored together with this flag set to True.
            ' DSPRecognizeString is set as well.
            s.DSPUseFTDICodeForRecognition = True
            ' Request-to-send handshaking is set on the IIF settings object, not on s.
            s.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
            s.iif.CamPowerThroughUSB = True

            s.hasImageAndFlow = True
            s.LaserWarmingUpTime = 120

            ' Only the two MagdeBurg presets set isShallowSub.
            s.isShallowSub = True

            ' setPMTLevelPresets takes three arrays of six bytes each, and the first two entries
            ' are zero in every preset. Within each position the three arrays rise: 70, 80, 86 for
            ' the third entry here.
            s.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 70, 90, 90, 90}, New Byte() {0, 0, 80, 105, 105, 100}, New Byte() {0, 0, 86, 115, 115, 110})

            ' Each preset stamps its own configuration release into a VersionTrackableClass built
            ' from a fixed DateTime.
            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2013, 12, 13))

            ' Assigning to the function name sets the return value; End Function then returns s.
            MagdeBurg1 = s


        End Function

        ''' <summary>
        ''' This function returns the settings of the SolraVik magde burg 2
        ''' </summary>
        Public Function MagdeBurg2() As SolraVikSetting


            ' Same layout as MagdeBurg1. The only differences are DefaultSheathSpeed, the FTDI
            ' code and the last PMT preset entries.
            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "MagdeBurg2"

            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2
            s.channels = New channel(6) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS R", 130, Color.Black, True, False), New channel("FWS L", 132, Color.Black, True, False), New channel("SWS", 134, Color.Blue, True, 3, 0, 120), New channel("FL Yellow", 136, Color.Yellow, True, 4, 0, 120), New channel("FL Orange", 138, Color.Orange, True, 5, 0, 120), New channel("FL Red", 140, Color.Red, True, 6, 0, 110)}

            s.hasCurvature = True


            'Hardware
            s.SerialNumber = MagdeBurg2_SerNr
            s.HardwareNr = MagdeBurg2_HardwareNr


            'PIC settings
            s.setHasPic(True)
            s.PIC = New PICSettings
            s.PIC.ConcentrationCounter = True
            s.EnableHardwareConcentration = False
            s.PIC.I2C = True
            s.PIC.I2CAbsPressure = True
            s.PIC.I2CDiffPressure = True
            s.PIC.HallSensor = True
            s.PIC.I2CPMTLevelControl = True
            s.PIC.I2CSheathPump = True
            s.PIC.I2CTemp_Sheath = True
            s.PIC.I2CTemp_PMT = True
            s.PIC.I2CTemp_Laser = True
            ' This is 60 here, against 72.5 in MagdeBurg1.
            s.PIC.DefaultSheathSpeed = 60
            s.PIC.TurnOnTimer = True
            s.PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal
            s.PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_noExternalSupply
            s.PIC.PowerSaveMode = PICSettings.PowerSaveModeEnum.direct
            s.PIC.I2CFTDIPowerSwitch = True

            'Water sensor
            s.PIC.WaterSensor = True
            s.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect

            s.hasWaterDetectionSensor = True

            'DC Pump
            s.hasDCSamplePump = True
            s.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New System.DateTime(1990, 1, 1), 0.00007)

            'digital outputs:
            s.digitalOutputs(0).name = "Bypass PinchValve"
            s.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            s.digitalOutputs(0).Visible = False
            s.hasBypassPinchValve = True
            s.digitalOutputs(6).name = "DSP setup"
            s.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            s.digitalOutputs(5).name = "DSP reset"
            s.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            s.hasVref = True

            s.iif = New IIFSettings(0, 0, 0, 0, 1280S, 1024S, True, False, 0, True, True, s.channels(3), True, 170496UI, 0.67, 115200 * 4)
            s.iif.minimumRequiredDSPVersion = "20110223"
            s.DSPRecognizeString = "USB Serial Port (COM"
            s.DSPRS232FTDICode = "FTFBXGZN"
            s.DSPUseFTDICodeForRecognition = True
            s.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
            s.iif.CamPowerThroughUSB = True

            s.hasImageAndFlow = True
            s.LaserWarmingUpTime = 120

            s.isShallowSub = True

            ' Compared with MagdeBurg1, only the last byte of the second and third arrays differs:
            ' 110 and 119 instead of 100 and 110.
            s.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 70, 90, 90, 90}, New Byte() {0, 0, 80, 105, 105, 110}, New Byte() {0, 0, 86, 115, 115, 119})

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2013, 12, 13))

            MagdeBurg2 = s

        End Function

        ''' <summary>
        ''' This function returns the settings of the SolraVik Tartu
        ''' </summary>
        Public Function Tartu() As SolraVikSetting

            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "Tartu"

            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2
            ' The seven-argument channels end with 105, 98, 98 and 126 here, instead of the 120,
            ' 120, 120, 110 that MagdeBurg1 uses.
            s.channels = New channel(6) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS R", 130, Color.Black, True, False), New channel("FWS L", 132, Color.Black, True, False), New channel("SWS", 134, Color.Blue, True, 3, 0, 105), New channel("FL Yellow", 136, Color.Yellow, True, 4, 0, 98), New channel("FL Orange", 138, Color.Orange, True, 5, 0, 98), New channel("FL Red", 140, Color.Red, True, 6, 0, 126)}
            s.hasCurvature = True
            ' These two lines must follow the channel array assignment. Setting DualFocus before
            ' it would be lost when the new array replaced the old one.
            s.hasDualLaserDistance = False
            ' Index 6 is FL Red, so only that channel has DualFocus cleared.
            s.channels(6).DualFocus = False

            'Hardware
            s.SerialNumber = Tartu_SerNr
            s.HardwareNr = Tartu_HardwareNr

            'PIC settings
            s.setHasPic(True)
            s.PIC = New PICSettings
            s.PIC.ConcentrationCounter = True
            s.EnableHardwareConcentration = False
            s.PIC.I2C = True
            s.PIC.I2CAbsPressure = True
            s.PIC.I2CDiffPressure = True
            s.PIC.HallSensor = True
            s.PIC.I2CPMTLevelControl = True
            s.PIC.I2CSheathPump = True
            s.PIC.I2CTemp_Sheath = True
            s.PIC.I2CTemp_PMT = True
            s.PIC.I2CTemp_Laser = True
            ' Unlike the MagdeBurg presets, Tartu sets no TurnOnTimer, power-supply, power-save or
            ' WaterSensor values, so those stay at the new PICSettings' own values.
            s.PIC.I2CFTDIPowerSwitch = True
            s.PIC.DefaultSheathSpeed = 60.4

            'DC Pump
            s.hasDCSamplePump = True
            s.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New System.DateTime(1990, 1, 1), 0.00007)

            'digital outputs:
            s.digitalOutputs(0).name = "Bypass PinchValve"
            s.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            s.digitalOutputs(0).Visible = False
            s.hasBypassPinchValve = True
            s.digitalOutputs(6).name = "DSP setup"
            s.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            s.digitalOutputs(5).name = "DSP reset"
            s.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            s.hasVref = True

            ' The first two arguments are 4 and 2 here, where the other presets that use this
            ' constructor pass 0 and 0.
            s.iif = New IIFSettings(4, 2, 0, 0, 1280S, 1024S, True, False, 0, True, True, s.channels(3), True, 170496UI, 0.67, 115200 * 4)
            s.iif.minimumRequiredDSPVersion = "20110223"

            s.iif.CamPowerThroughUSB = True
            s.DSPRecognizeString = "USB Serial Port (COM"
            s.DSPRS232FTDICode = "FTE4I3KG"
            s.DSPUseFTDICodeForRecognition = True
            s.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
            s.iif.CamPowerThroughUSB = True
            ' Only Tartu and MarseilleIII set a Mono16 bit depth.
            s.iif.BitDepth = BitDepth.Mono16

            s.hasImageAndFlow = True
            ' Tartu, MarseilleII and MaryLand use 230; MagdeBurg and MarseilleIII use 120.
            s.LaserWarmingUpTime = 230

            ' This is set to False explicitly, so the result does not depend on the Defaults
            ' value.
            s.hasWaterDetectionSensor = False

            ' These presets are lower than the MagdeBurg ones; the last column runs 73, 88, 103.
            s.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 35, 51, 46, 73}, New Byte() {0, 0, 47, 69, 62, 88}, New Byte() {0, 0, 59, 87, 77, 103})

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2018, 4, 6))

            Tartu = s

        End Function

        ''' <summary>
        ''' This function returns the settings of the SolraVik Marseille II
        ''' </summary>
        Public Function MarseilleII() As SolraVikSetting


            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "MarseilleII"

            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2
            ' All seven channels use the five-argument constructor with the last flag False, so
            ' none carries the extra three values that the other PIC presets pass.
            s.channels = New channel(6) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS R", 130, Color.Black, True, False), New channel("FWS L", 132, Color.Black, True, False), New channel("SWS", 134, Color.Blue, True, False), New channel("FL Yellow", 136, Color.Yellow, True, False), New channel("FL Orange", 138, Color.Orange, True, False), New channel("FL Red", 140, Color.Red, True, False)}
            s.hasCurvature = True
            ' This offset and constant are set as a pair; MagdeBurg and Tartu leave both at their
            ' defaults.
            s.triggerlevelOffset = -4.465949721
            s.triggerlevelConstant = 1.064234308


            'Hardware
            s.SerialNumber = MarseilleII_SerNr
            s.HardwareNr = MarseilleII_HardwareNr

            'PIC settings
            s.setHasPic(True)
            s.PIC = New PICSettings
            s.PIC.ConcentrationCounter = True
            s.EnableHardwareConcentration = False
            s.PIC.I2CTemp_Sheath = True
            s.PIC.I2C = True
            s.PIC.I2CAbsPressure = True
            s.PIC.I2CDiffPressure = True
            s.PIC.HallSensor = True
            ' MultiSampler and DeHuiler are enabled only in this preset. The MultiSampleSettings
            ' built below go with them.
            s.PIC.MultiSampler = True
            s.PIC.DeHuiler = True
            s.PIC.I2CSheathPump = True
            s.PIC.DefaultSheathSpeed = 61.2

            'Multi sampler
            Dim valves(5) As SolraVik.CytoSettings.PIC.MultiSampler_settings.PinchValve
            ' valves(5) gives six slots, so i runs 0 to 5 and each slot is filled exactly once.
            For i = 0 To valves.Length - 1
                ' Trace: i = 0 gives PinchValve(2, 0, 1.0, NormallyClosed, "Pinch valve1"), and i
                ' = 5 gives (7, 10, ..., "Pinch valve6"). The first argument therefore takes 2 to
                ' 7 and the second takes even values 0 to 10. The & join adds no space before the
                ' number.
                Dim valve = New SolraVik.CytoSettings.PIC.MultiSampler_settings.PinchValve(i + 2, 2 * i, 1.0, SolraVik.CytoSettings.PIC.MultiSampler_settings.PinchValve.NormallyPosition.NormallyClosed, "Pinch valve" & (i + 1))
                valves(i) = valve
            Next
            ' The pumps take 0 and 1 as their first argument, which does not collide with the
            ' valves' 2 to 7.
            Dim sea = New SolraVik.CytoSettings.PIC.MultiSampler_settings.Pump(0, 1.0, 1.0, 1.0, "Pump Sea")
            Dim soap = New SolraVik.CytoSettings.PIC.MultiSampler_settings.Pump(1, 1.0, 1.0, 1.0, "Pump Soap")
            ' The valve array and both pumps go into one MultiSampler_settings, which is then hung
            ' on the PIC object created above.
            Dim ms = New SolraVik.CytoSettings.PIC.MultiSampler_settings(valves, sea, soap)
            s.PIC.MultiSampleSettings = ms


            'DC Pump
            s.hasDCSamplePump = True
            s.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New System.DateTime(1990, 1, 1), 0.00007)

            'digital outputs:
            s.digitalOutputs(0).name = "Bypass PinchValve"
            s.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            s.digitalOutputs(0).Visible = False
            s.hasBypassPinchValve = True
            s.digitalOutputs(6).name = "DSP setup"
            s.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            s.digitalOutputs(5).name = "DSP reset"
            s.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            s.hasVref = True

            ' MarseilleII sets neither CamPowerThroughUSB nor PMT level presets, so both keep
            ' their Defaults values.
            s.iif = New IIFSettings(0, 0, 0, 0, 1280S, 1024S, True, False, 0, True, True, s.channels(3), True, 170496UI, 0.67, 115200 * 4)
            s.iif.minimumRequiredDSPVersion = "20110223"
            s.DSPRecognizeString = "USB Serial Port (COM"
            s.DSPRS232FTDICode = "FTE4I7YJ"
            s.DSPUseFTDICodeForRecognition = True
            s.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend

            s.hasImageAndFlow = True
            s.LaserWarmingUpTime = 230

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2016, 5, 25))

            MarseilleII = s
        End Function

        ''' <summary>
        ''' This function returns the settings of the SolraVik Marseille III
        ''' </summary>
        Public Function MarseilleIII() As SolraVikSetting

            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "MarseilleIII"

            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2
            ' Here FWS L sits at 130 and FWS R at 132, the reverse of the other presets. FL Yellow
            ' is drawn in GreenYellow.
            s.channels = New channel(6) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS L", 130, Color.Black, True, False), New channel("FWS R", 132, Color.Black, True, False), New channel("SWS", 134, Color.Blue, True, 3, 0, 120), New channel("FL Yellow", 136, Color.GreenYellow, True, 4, 0, 120), New channel("FL Orange", 138, Color.Orange, True, 5, 0, 120), New channel("FL Red", 140, Color.Red, True, 6, 0, 110)}
            s.hasCurvature = True
            s.triggerlevelOffset = -4.366396648
            s.triggerlevelConstant = 1.069929346

            'Hardware
            s.SerialNumber = MarseilleIII_SerNr
            s.HardwareNr = MarseilleIII_HardwareNr

            'PIC settings
            s.setHasPic(True)
            s.PIC = New PICSettings
            s.PIC.ConcentrationCounter = True
            s.EnableHardwareConcentration = False
            s.PIC.I2C = True
            s.PIC.I2CAbsPressure = True
            s.PIC.I2CDiffPressure = True
            s.PIC.HallSensor = True
            s.PIC.I2CPMTLevelControl = True
            s.PIC.I2CSheathPump = True
            s.PIC.I2CTemp_Sheath = True
            s.PIC.I2CTemp_PMT = True
            s.PIC.I2CTemp_Laser = True
            ' I2CSamplePump and I2CTemp_System are enabled only in this preset.
            s.PIC.I2CSamplePump = True
            s.PIC.I2CTemp_System = True
            s.PIC.I2CFTDIPowerSwitch = True
            s.PIC.DefaultSheathSpeed = 67.5

            'DC Pump
            s.hasDCSamplePump = True
            s.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New System.DateTime(1990, 1, 1), 0.00007)


            'digital outputs:
            s.digitalOutputs(0).name = "Bypass PinchValve"
            s.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            s.digitalOutputs(0).Visible = False
            s.hasBypassPinchValve = True
            s.digitalOutputs(6).name = "DSP setup"
            s.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            s.digitalOutputs(5).name = "DSP reset"
            s.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            s.hasVref = True

            ' This uses a six-argument IIFSettings constructor instead of the sixteen-argument
            ' one. It still passes s.channels(3), which is SWS, and the UInteger 170496.
            s.iif = New IIFSettings(s.channels(3), 8.4, 4, 10, 170496UI, -1)


            s.iif.minimumRequiredDSPVersion = "20110223"

            s.iif.CamPowerThroughUSB = True
            s.DSPRecognizeString = "USB Serial Port (COM"
            s.DSPRS232FTDICode = "FTB3ROQB"
            s.DSPUseFTDICodeForRecognition = True
            s.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
            s.iif.CamPowerThroughUSB = True
            s.iif.BitDepth = BitDepth.Mono16

            s.hasImageAndFlow = True
            s.LaserWarmingUpTime = 120

            s.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 66, 75, 59, 88}, New Byte() {0, 0, 66, 85, 69, 98}, New Byte() {0, 0, 76, 95, 79, 108})

            ' The staining module is created and filled only in this preset. All its timings are
            ' plain integers assigned to a new StainingModuleSettings.
            s.StainingModule = New StainingModuleSettings
            s.StainingModule.PrimeSeconds = 60
            s.StainingModule.FlushSeconds1 = 40
            s.StainingModule.FlushSeconds2 = 60
            s.StainingModule.FlushSeconds3 = 15
            s.StainingModule.FlushSeconds4 = 15
            s.StainingModule.FlushSeconds5 = 30

            s.StainingModule.DyeAmount = 4
            ' 30 * 60 = 1800 seconds of incubation.
            s.StainingModule.IncubateSeconds = 30 * 60
            s.StainingModule.MixDutyCycle = 25

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2018, 10, 25))

            MarseilleIII = s

        End Function

        ''' <summary>
        ''' A module Function with no access modifier is Public in Visual Basic, so this preset is
        ''' reachable like the others.
        ''' </summary>
        Function MaryLand() As SolraVikSetting

            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "Maryland"

            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2
            ' Here index 3 is FL Blue, not SWS. The IIFSettings call below, which passes
            ' s.channels(3), therefore receives the FL Blue channel.
            s.channels = New channel(6) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS", 130, Color.Black, True, False), New channel("SWS", 132, Color.Blue, True, False), New channel("FL Blue", 134, Color.Purple, True, False), New channel("FL Yellow", 136, Color.Yellow, True, False), New channel("FL Yellow HF", 138, Color.Pink, True, False), New channel("FL Red", 140, Color.Red, True, False)}

            'Hardware
            s.SerialNumber = MaryLand_SerNr
            s.HardwareNr = MaryLand_HardwareNr
            ' This is a one-element array literal holding a hardware number this instrument used
            ' before.
            s.OldHardwareNrs = {"FTSF9PYG"}

            'PIC settings
            s.setHasPic(True)
            s.PIC = New PICSettings
            s.PIC.ConcentrationCounter = True
            s.EnableHardwareConcentration = False
            ' Only five PIC flags are set, with no sheath pump, PMT level control or
            ' DefaultSheathSpeed.
            s.PIC.I2CTemp_Sheath = True
            s.PIC.I2C = True
            s.PIC.I2CAbsPressure = True
            s.PIC.I2CDiffPressure = True
            s.PIC.HallSensor = True

            'DC Pump
            s.hasDCSamplePump = True
            s.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New System.DateTime(1990, 1, 1), 0.00007)

            'digital outputs:
            s.digitalOutputs(0).name = "Bypass PinchValve"
            s.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            s.digitalOutputs(0).Visible = False
            s.hasBypassPinchValve = True
            s.digitalOutputs(6).name = "DSP setup"
            s.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            s.digitalOutputs(5).name = "DSP reset"
            s.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            s.hasVref = True

            ' The arguments are the same as in MagdeBurg1, but the channel object passed differs,
            ' as noted at the channel array.
            s.iif = New IIFSettings(0, 0, 0, 0, 1280S, 1024S, True, False, 0, True, True, s.channels(3), True, 170496UI, 0.67, 115200 * 4)
            s.iif.minimumRequiredDSPVersion = "20110223"
            s.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
            s.DSPRecognizeString = "USB Serial Port (COM"
            s.DSPRS232FTDICode = "FTEMYEXK"
            s.DSPUseFTDICodeForRecognition = True

            s.LaserWarmingUpTime = 230
            ' No PMT presets, trigger-level values or water-detection settings are assigned, so
            ' all of them come from Defaults.
            s.hasImageAndFlow = True

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2011, 11, 9))

            MaryLand = s


        End Function

        Public Function ZENLEZO() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            ' The channel(9) array below holds ten channels. DSP and Trigger2 at indices 7 and 8
            ' use number 0 like Trigger1, and FL Orange LS at index 9 takes 146. The numbered
            ' channels step by 2 from 130 to 140 and then jump to 146.
            s.name = "ZENLEZO"


            'Stream
            s.SampleCorespeed = 2

            'Real channels
            s.channels = New channel(9) {
                New channel("Trigger1", 0, Color.Gray, False, False),
                New channel("FWS", 130, Color.Black, True, False),
                New channel("SWS HS", 132, Color.Blue, True, True),
                New channel("FL Red HS", 134, Color.Red, True, True),
                New channel("FL Orange HS", 136, Color.Orange, True, True),
                New channel("SWS LS", 138, Color.Blue, True, False),
                New channel("FL Red LS", 140, Color.Red, True, False),
                New channel("DSP", 0, Color.Gray, False, False),
                New channel("Trigger2", 0, Color.Gray, False, False),
                New channel("FL Orange LS", 146, Color.Orange, True, False)}

            'Hardware
            s.SerialNumber = ZENLEZO_SerNr
            s.HardwareNr = ZENLEZO_HardwareNr
            ' A one-element array holding a hardware number this instrument used before, as in
            ' MaryLand.
            s.OldHardwareNrs = {"FTDDKEUW"}

            ' Only this preset, ZALRIZA and ALDALIX set sampleSpeedRatio. The PIC-based presets
            ' above leave it at the default.
            s.sampleSpeedRatio = 0.00793
            ' The constant and offset are a pair; ZALRIZA uses 1.14 and -7.
            s.triggerlevelConstant = 1.142
            s.triggerlevelOffset = -4
            ' Only the three presets without a PIC set hasExternalSupply.
            s.hasExternalSupply = True

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2010, 3, 18))

            ZENLEZO = s
        End Function


        Public Function ZALRIZA() As SolraVikSetting
            ' channel(10) below gives eleven channels. DSP and Trigger2 sit at indices 7 and 8,
            ' and the two remaining HS channels at 9 and 10. As in ZENLEZO, no PIC, IIFSettings or
            ' digital outputs are set here.
            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            ' Core speed 2 and sampleSpeedRatio 0.00793 match ZENLEZO.
            s.name = "ZALRIZA"


            'Stream
            s.SampleCorespeed = 2

            'Real channels
            s.channels = New channel(10) {
                New channel("Trigger1", 0, Color.Gray, False, False),
                New channel("FWS", 130, Color.Black, True, False),
                New channel("SWS LS", 132, Color.Blue, True, False),
                New channel("FL Yellow LS", 134, Color.Yellow, True, False),
                New channel("FL Orange LS", 136, Color.Orange, True, False),
                New channel("FL Red LS", 138, Color.Red, True, False),
                New channel("FL Red HS", 140, Color.Red, True, True),
                New channel("DSP", 0, Color.Gray, False, False),
                New channel("Trigger2", 0, Color.Gray, False, False),
                New channel("FL Orange HS", 146, Color.Orange, True, True),
                New channel("FL SWS HS", 148, Color.Blue, True, True)}

            'Hardware
            s.SerialNumber = ZALRIZA_SerNr
            s.HardwareNr = ZALRIZA_HardwareNr
            s.OldHardwareNrs = {"FTCTT6LM"}

            s.sampleSpeedRatio = 0.00793
            s.triggerlevelConstant = 1.14
            ' Compared with ZENLEZO, the offset is -7 instead of -4 and the constant 1.14 instead
            ' of 1.142.
            s.triggerlevelOffset = -7

            s.hasExternalSupply = True

            ' Only this of the last three presets sets a laser warm-up time; ZENLEZO and ALDALIX
            ' keep the default.
            s.LaserWarmingUpTime = 60

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2011, 12, 11))

            ZALRIZA = s

        End Function

        Public Function ALDALIX() As SolraVikSetting

            Dim s As SolraVikSetting = Defaults(ElectronicType.Garrinor)

            s.name = "ALDALIX"

            'Hardware
            s.HardwareNr = ALDALIX_HardwareNr
            ' HardwareNr and SerialNumber are independent assignments, so their order here,
            ' reversed from the other presets, has no effect.
            s.SerialNumber = ALDALIX_SerNr


            'SolraVik settings:
            'Stream
            s.SampleCorespeed = 2.2

            'Real channels
            s.channels = New channel(5) {New channel("Trigger1", 0, Color.Gray, False, False), New channel("FWS", 130, Color.Black, True, False), New channel("SWS", 132, Color.Blue, True, False), New channel("FL Yellow", 134, Color.Yellow, True, False), New channel("FL Orange", 136, Color.Orange, True, False), New channel("FL Red", 138, Color.Red, True, False)}

            ' The channel(5) array above holds six channels, numbered 130 to 138 after Trigger1,
            ' with no DSP or Trigger2 entries.
            s.sampleSpeedRatio = 0.00793

            ' Only the offset is set; triggerlevelConstant keeps its Defaults value.
            s.triggerlevelOffset = 0

            ' This is set to False explicitly, as in Tartu.
            s.hasWaterDetectionSensor = False
            s.hasExternalSupply = True

            s.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New DateTime(2012, 12, 9))
            ALDALIX = s
        End Function

    End Module
End Namespace
