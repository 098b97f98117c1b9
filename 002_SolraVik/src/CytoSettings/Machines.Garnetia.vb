' Each function builds the full configuration for one instrument and returns it as a
' SolraVikSetting. Every function starts from Defaults(ElectronicType.Ruud) and overwrites fields
' in the same sequence: identity, trigger calibration, channel table, PMT presets, PIC board
' flags, sample pump, digital outputs, submersion and water sensing, camera, and a release stamp.
' The functions share no state, and any field a function leaves alone keeps whatever Defaults gave
' it. Inside each function, order matters in two places. The channel array must be assigned before
' the camera settings read ret.channels(3), and PIC flags are only kept if they are set after the
' New PICSettings assignment.
Imports SolraVik.CytoSettings.SolraVikSetting
Imports SolraVik.Calibration
Imports SolraVik.Serializing


Namespace CytoSettings

Partial Public Module Machines
    ''' <summary>
    ''' The serial and hardware numbers are public constants, so these functions and other callers
    ''' use the same strings. Each pair is copied into SerialNumber and HardwareNr of its own
    ''' machine's setting.
    ''' </summary>
    Public Const Garnetia_SerNr As String = "CS-2015-72"
    Public Const Garnetia_HardwareNr As String = "FTYHJIRKA"
    Public Const RENVOLOR_SerNr As String = "CS-2016-76"
    Public Const RENVOLOR_HardwareNr As String = "FTLVX4EA"
    Public Const Galmevia_SerNr As String = "CS-2016-79"
    Public Const Galmevia_HardwareNr As String = "FTTGCZ8A"

    Public Function Garnetia() As SolraVikSetting
        ' Removing any assignment below makes this machine fall back to the Ruud default, not to
        ' the value another function here uses.
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ret.name = "Garnetia"
        ret.SerialNumber = Garnetia_SerNr
        ret.HardwareNr = Garnetia_HardwareNr

        ' Every function sets its own trigger-level offset and constant, and no two functions
        ' share them, so these values must not be copied from one machine to another.
        ret.triggerlevelOffset = -3.523910615
        ret.triggerlevelConstant = 1.067919816

        ret.DSPRS232FTDICode = "FTB3ROCO"

        ' Index 3 must stay SWS because the camera settings are built from ret.channels(3). The
        ' second argument follows position as 130 + 2 × (index − 1), so SWS at index 3 gets 134,
        ' and Trigger1 takes 0.
        ret.channels = {
           New channel("Trigger1", 0, Color.Gray, False, False), _
           New channel("FWS L", 130, Color.Black, True, False), _
           New channel("FWS R", 132, Color.Black, True, False), _
           New channel("SWS", 134, Color.Blue, True, 3, 0, 110), _
           New channel("FL Yellow", 136, Color.Yellow, True, 4, 0, 110), _
           New channel("FL Orange", 138, Color.Orange, True, 5, 0, 110), 
           New channel("FL Red", 140, Color.Red, True, 6, 0, 120)}



        ' Each preset row rises column by column (55/60/65, 75/85/95, 80/90/100). In these
        ' six-entry rows, position n−1 lines up with the channel whose fifth argument is n. SWS
        ' (3) sits at 55 and FL Red (6) at 80, while positions 0 and 1 hold 0 because no channel
        ' carries 1 or 2.
        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {0, 0, 55, 75, 75, 80},
           New Byte() {0, 0, 60, 85, 85, 90},
           New Byte() {0, 0, 65, 95, 95, 100}
        )
        ret.hasCurvature = True
        ret.hasVref = True

        ' A fresh PICSettings replaces PIC on the next line, so every PIC flag must be assigned
        ' after that replacement. Any flag set earlier would be discarded with the old object.
        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ' Every function pairs PIC.ConcentrationCounter = True with EnableHardwareConcentration =
        ' False.
        ret.EnableHardwareConcentration = False

        ret.PIC.HallSensor = True
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ' PRITAREX is the only function that sets I2CExtPressure to True.
        ret.PIC.I2CExtPressure = False
        ' DefaultSheathSpeed is per machine: 69.4 here and in Forestry and PRITAREX, and 70.2,
        ' 70.6, 67.8 and 68.6 in the others.
        ret.PIC.DefaultSheathSpeed = 69.4

        ret.hasDCSamplePump = True
        ' All seven functions build the DC sample pump with identical arguments.
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False

        ' Only outputs 0, 5 and 6 are configured here, and the other outputs keep their default
        ' configuration. Output 1 is used by Jalretro for the external pinch valve and by PRIDATO
        ' for the deflate valve.
        ret.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)

        ret.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
        ret.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
        ret.hasBypassPinchValve = True
        ret.hasSubmode = False
        ret.isShallowSub = False
        ret.hasWaterDetectionSensor = False
        ' Every function uses PICDirect, even where no water sensor is fitted. In each function,
        ' hasWaterDetectionSensor and PIC.WaterSensor are set to the same value.
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = False

        ret.hasImageAndFlow = True
        ' This sixteen-argument constructor receives ret.channels(3), so it depends on the channel
        ' array assigned above; done any earlier, it would read the array left by Defaults.
        ' Jalretro passes exactly the same arguments, and both functions then overwrite Brightness
        ' and Gain.
        ret.iif = New IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, ret.channels(3), True, 170496, 0.41875, 460800)
        ret.iif.minimumRequiredDSPVersion = "20110223"
        ret.iif.Brightness = 4
        ret.iif.Gain = 13
        ret.DSPRecognizeString = "USB Serial Port (COM"
        ret.DSPUseFTDICodeForRecognition = True
        ret.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
        ret.iif.CamPowerThroughUSB = True
        ret.LaserWarmingUpTime = 120.0


        ' The date passed to VersionTrackableClass is the release stamp for this machine's
        ' configuration, and each function passes its own.
        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 3, 3))

        Return ret
    End Function


    Public Function Forestry() As SolraVikSetting
        ' Forestry is the only function that sets hasImageAndFlow to False. It also assigns no
        ' iif, no DSPRS232FTDICode, no DSPRecognizeString and no DSP reset or setup outputs.
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ret.name = "Forestry"
        ret.SerialNumber = Forestry_SerNr
        ret.HardwareNr = Forestry_HardwareNr

        ret.triggerlevelOffset = -3.505111732
        ret.triggerlevelConstant = 1.068335524

        ' The positions and second arguments match the other seven-channel layouts. Here FL Orange
        ' carries both 8 and 120.
        ret.channels = {
           New channel("Trigger1", 0, Color.Gray, False, False), _
           New channel("FWS L", 130, Color.Black, True, False), _
           New channel("FWS R", 132, Color.Black, True, False), _
           New channel("SWS", 134, Color.Blue, True, 2, 0, 110), _
           New channel("FL Yellow", 136, Color.Yellow, True, 3, 0, 110), _
           New channel("FL Orange", 138, Color.Orange, True, 8, 0, 120), _
           New channel("FL Red", 140, Color.Red, True, 1, 0, 110)}

        ' In these eight-entry rows, SWS carries 2, so 55/60/65 sit at position 1. FL Orange
        ' carries 8, so 80/90/100 sit at position 7, and the remaining positions hold 75/85/95.
        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {75, 55, 75, 75, 75, 75, 75, 80},
           New Byte() {85, 60, 85, 85, 85, 85, 85, 90},
           New Byte() {95, 65, 95, 95, 95, 95, 95, 100}
        )


        ret.hasCurvature = True
        ret.hasVref = True

        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ret.EnableHardwareConcentration = False
        ret.PIC.HallSensor = True
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ret.PIC.I2CExtPressure = False
        ret.PIC.DefaultSheathSpeed = 69.4

        ret.hasDCSamplePump = True
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False

        ret.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)

        ret.hasBypassPinchValve = True
        ret.hasSubmode = False
        ret.isShallowSub = False
        ret.hasWaterDetectionSensor = False
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = False

        ret.hasImageAndFlow = False
        ret.LaserWarmingUpTime = 120.0

        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 7, 13))

        Return ret
    End Function


    Public Function Jalretro() As SolraVikSetting
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ' The stored name is "IXVILIN", not the function's name, and anything that reads ret.name
        ' sees that string.
        ret.name = "IXVILIN"
        ret.SerialNumber = Jalretro_SerNr
        ret.HardwareNr = Jalretro_HardwareNr

        ret.triggerlevelOffset = -3.595027933
        ret.triggerlevelConstant = 1.075392705

        ret.DSPRS232FTDICode = "FTGPFQZ1"

        ret.channels = {
           New channel("Trigger1", 0, Color.Gray, False, False), _
           New channel("FWS L", 130, Color.Black, True, False), _
           New channel("FWS R", 132, Color.Black, True, False), _
           New channel("SWS", 134, Color.Blue, True, 2, 0, 110), _
           New channel("FL Yellow", 136, Color.Yellow, True, 3, 0, 110), _
           New channel("FL Orange", 138, Color.Orange, True, 8, 0, 120), _
           New channel("FL Red", 140, Color.Red, True, 1, 0, 110)}

        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {75, 55, 75, 75, 75, 75, 75, 80},
           New Byte() {85, 60, 85, 85, 85, 85, 85, 90},
           New Byte() {95, 65, 95, 95, 95, 95, 95, 100}
        )

        ret.hasCurvature = True
        ret.hasVref = True

        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ret.EnableHardwareConcentration = False
        ret.PIC.HallSensor = True
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ' FlowThroughPressureSensors is set to True here and in Renvolor, PRIDATO and Galmevia.
        ' Garnetia, Forestry and PRITAREX leave it at its default.
        ret.PIC.FlowThroughPressureSensors = True
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ret.PIC.I2CExtPressure = False
        ret.PIC.DefaultSheathSpeed = 70.2

        ret.hasDCSamplePump = True
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False

        ' This is the only function that sets hasExternalPinchValve to True. Output 1 matches it
        ' and is the only Configure call anywhere here that passes True as its second argument.
        ret.hasBypassPinchValve = True
        ret.hasExternalPinchValve = True
        ret.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
        ret.digitalOutputs(1).Configure("External PinchValve", True, digitalOutput.DI_Type.ExternalPinchValve)
        ret.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
        ret.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)

        ret.hasSubmode = False
        ret.isShallowSub = False
        ret.hasWaterDetectionSensor = False
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = False

        ret.hasImageAndFlow = True
        ret.iif = New IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, ret.channels(3), True, 170496, 0.41875, 460800)
        ret.iif.minimumRequiredDSPVersion = "20110223"
        ret.iif.Brightness = 4
        ret.iif.Gain = 13
        ret.DSPRecognizeString = "USB Serial Port (COM"
        ret.DSPUseFTDICodeForRecognition = True
        ret.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
        ret.iif.CamPowerThroughUSB = True
        ret.LaserWarmingUpTime = 120.0

        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2018, 10, 2))

        Return ret
    End Function

    ''' <summary>
    ''' The only setup here that sets the internal temperature, voltage and pressure offsets, and
    ''' one of two that set SampleCorespeed (PRIDATO is the other).
    ''' </summary>
    Public Function PRITAREX() As SolraVikSetting
        ' PRITAREX configures its outputs by direct field assignment rather than Configure and
        ' leaves isShallowSub unassigned, so that flag keeps its default.
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ret.name = "PRITAREX"

        ret.SerialNumber = PRITAREX_SerNr
        ret.HardwareNr = PRITAREX_HardwareNr

        ret.OffsetInternalTemperature = 0
        ret.OffsetInternalVoltage = 0
        ret.OffsetPressure = 0
        ret.SampleCorespeed = 2.2F

        ' SolraVik MK-II, PRITAREX
        ret.channels = {New channel("Trigger1", 0, Color.Gray, False, False), _
                    New channel("FWS L", 130, Color.Black, True, False), _
                    New channel("FWS R", 132, Color.Black, True, False), _
                    New channel("SWS", 134, Color.Blue, True, 2, 0, 110), _
                    New channel("FL Yellow", 136, Color.Yellow, True, 8, 0, 120), _
           New channel("FL Orange", 138, Color.Orange, True, 3, 0, 110), _
                    New channel("FL Red", 140, Color.Red, True, 1, 0, 110)}

        ' FL Yellow carries 8 in this layout, so the 80/90/100 at position 7 line up with it. SWS
        ' carries 2, matching 55/60/65 at position 1.
        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {75, 55, 75, 75, 75, 75, 75, 80},
           New Byte() {85, 60, 85, 85, 85, 85, 85, 90},
           New Byte() {95, 65, 95, 95, 95, 95, 95, 100}
        )

        ret.hasCurvature = True

        ret.triggerlevelOffset = -3.759162011
        ret.triggerlevelConstant = 1.064101216

        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ret.EnableHardwareConcentration = False
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ret.PIC.HallSensor = True ' missing on PIC
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.DefaultSheathSpeed = 69.4
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ret.PIC.I2CExtPressure = True

        ret.hasDCSamplePump = True
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False


        ' Visible is set only on output 0. Outputs 5 and 6 below get just a name and type, so
        ' their Visible and any other state stay as Defaults left them.
        ret.digitalOutputs(0).name = "Bypass PinchValve"
        ret.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
        ret.digitalOutputs(0).Visible = False
        ret.hasBypassPinchValve = True
        ret.hasExternalPinchValve = False

        ret.digitalOutputs(6).name = "DSP setup"
        ret.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
        ret.digitalOutputs(5).name = "DSP reset"
        ret.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset


        ret.hasVref = True

        ' This is the only function that sets hasSubmode to True.
        ret.hasSubmode = True

        ret.hasWaterDetectionSensor = True  ' as water sensor ID changed from old color version to the new black one, this setting was set to TRUE due to makeShort() fix in getSampelSensorValue()
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = True

        ' Brightness and Gain are not overridden here, so the constructor's values stand. The
        ' first two arguments are 11 and 4, where Garnetia and Jalretro pass 0 and 0.
        ret.iif = New IIFSettings(11, 4, 0, 0, 1280, 1024, True, False, 0, True, True, ret.channels(3), True, 170496, 0.41875, 460800)
        ret.iif.minimumRequiredDSPVersion = "20110223"
        ' This recognize string lacks the "(COM" suffix that every other function with a camera
        ' uses, so it is a shorter prefix.
        ret.DSPRecognizeString = "USB Serial Port"
        ret.DSPRS232FTDICode = "FTGAMFFH"
        ret.DSPUseFTDICodeForRecognition = True
        ret.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
        ret.iif.CamPowerThroughUSB = True
        ret.hasImageAndFlow = True

        ret.LaserWarmingUpTime = 120.0

        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 6, 20))

        Return ret
    End Function


#Region "2016"

    ''' <summary>
    ''' Same channel layout and presets as PRITAREX; the camera uses the six-argument IIFSettings
    ''' constructor.
    ''' </summary>
    Public Function Renvolor() As SolraVikSetting
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ret.name = "RENVOLOR"
        ret.SerialNumber = RENVOLOR_SerNr
        ret.HardwareNr = RENVOLOR_HardwareNr

        ' Renvolor's channel layout and preset rows are identical to PRITAREX's. Only the
        ' calibration, FTDI code and PIC details differ.
        ret.triggerlevelOffset = -3.573351955
        ret.triggerlevelConstant = 1.065359842
        ret.DSPRS232FTDICode = "FTGPH0DR"
        ret.channels = {
           New channel("Trigger1", 0, Color.Gray, False, False), _
           New channel("FWS L", 130, Color.Black, True, False), _
           New channel("FWS R", 132, Color.Black, True, False), _
           New channel("SWS", 134, Color.Blue, True, 2, 0, 110), _
           New channel("FL Yellow", 136, Color.Yellow, True, 8, 0, 120), _
           New channel("FL Orange", 138, Color.Orange, True, 3, 0, 110), _
           New channel("FL Red", 140, Color.Red, True, 1, 0, 110)}

        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {75, 55, 75, 75, 75, 75, 75, 80},
           New Byte() {85, 60, 85, 85, 85, 85, 85, 90},
           New Byte() {95, 65, 95, 95, 95, 95, 95, 100}
        )
        ret.hasCurvature = True
        ret.hasVref = True

        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ret.EnableHardwareConcentration = False
        ret.PIC.HallSensor = True
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ret.PIC.I2CExtPressure = False
        ret.PIC.DefaultSheathSpeed = 70.6
        ret.PIC.FlowThroughPressureSensors = True

        ret.hasDCSamplePump = True
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False

        ret.hasBypassPinchValve = True
        ret.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)

        ret.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
        ret.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
        ret.hasSubmode = False
        ret.isShallowSub = False
        ret.hasWaterDetectionSensor = False
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = False

        ' The six-argument constructor also reads ret.channels(3), so the channel order rule above
        ' applies here too.
        ret.hasImageAndFlow = True
        ' Still passes channels(3), which is SWS. The second argument here is 8.53F, where PRIDATO
        ' and Galmevia pass 10.1F.
        ret.iif = New IIFSettings(ret.channels(3), 8.53F, 0, 16, 170496, -1)
        ret.iif.minimumRequiredDSPVersion = "20110223"
        ret.DSPRecognizeString = "USB Serial Port (COM"
        ret.DSPUseFTDICodeForRecognition = True
        ret.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
        ret.iif.CamPowerThroughUSB = True
        ret.LaserWarmingUpTime = 120.0

        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 11, 21))

        Return ret
    End Function

    Public Function PRIDATO() As SolraVikSetting
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ret.name = "PRIDATO"
        ret.SerialNumber = PRIDATO_SerNr
        ret.HardwareNr = PRIDATO_HardwareNr

        ' PRIDATO's trigger offset is the furthest from zero of all the functions here. It is
        ' specific to this unit, like every other offset in this file.
        ret.triggerlevelOffset = -4.728994413
        ret.triggerlevelConstant = 1.06409793

        ret.DSPRS232FTDICode = "FTHGA9UJ"

        ' Solravik MK-II - PRIDATO (Brest)
        ret.SampleCorespeed = 2.2F
        ' Ten channels appear here. Indices 7 and 8 (DSP, Trigger2) take 0 and False, yet FL Green
        ' at index 9 still takes 146 = 130 + 2 × 8, so the second argument keeps following
        ' position. SWS stays at index 3.
        ret.channels = {
           New channel("Trigger1", 0, Color.Gray, False, False), _
           New channel("FWS L", 130, Color.Black, True, False), _
           New channel("FWS R", 132, Color.Black, True, False), _
           New channel("SWS", 134, Color.Blue, True, 6, 0, 110), _
           New channel("FL Red", 136, Color.Red, True, 1, 0, 110), _
            New channel("FL Yellow", 138, Color.Yellow, True, 8, 0, 120), _
           New channel("FL Orange", 140, Color.Orange, True, 3, 0, 110), _
           New channel("DSP", 0, Color.Gray, False, False), _
           New channel("Trigger2", 0, Color.Gray, False, False), _
           New channel("FL Green", 146, Color.Green, True, 2, 0, 110)}

        ' SWS carries 6, so 55/60/65 sit at position 5. FL Yellow carries 8, so 80/90/100 sit at
        ' position 7.
        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {75, 75, 75, 75, 75, 55, 75, 80},
           New Byte() {85, 85, 85, 85, 85, 60, 85, 90},
           New Byte() {95, 95, 95, 95, 95, 65, 95, 100}
        )
        ret.hasCurvature = True
        ret.hasVref = True

        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ret.EnableHardwareConcentration = False
        ret.PIC.HallSensor = True
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ret.PIC.I2CExtPressure = False
        ret.PIC.DefaultSheathSpeed = 67.8
        ret.PIC.FlowThroughPressureSensors = True
        ' PRIDATO is the only function that sets the external battery, the battery voltage sensor,
        ' the turn-on timer with its polarity, and the external supply power mode.
        ret.hasExternalBatterie = True
        ret.hasExtBatteryVoltageSensor = True
        ret.PIC.TurnOnTimer = True
        ret.PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal
        ret.PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_ExternalSupply

        ret.hasDCSamplePump = True
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False


        ret.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
        ' Output 1 drives the deflate pinch valve here, where Jalretro uses it for the external
        ' pinch valve.
        ret.digitalOutputs(1).Configure("Deflate PinchValve", False, digitalOutput.DI_Type.DeflatePinchValve)
        ret.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
        ret.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)

        ret.hasBypassPinchValve = True
        ' Shallow-sub is set while hasSubmode stays False; PRITAREX is the reverse.
        ret.isShallowSub = True
        ret.hasSubmode = False
        ' As in PRITAREX, both water flags are True while the connection stays PICDirect.
        ret.hasWaterDetectionSensor = True
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = True

        ret.hasImageAndFlow = True
        ret.iif = New IIFSettings(ret.channels(3), 10.1F, 0, 16, 170496, -1)
        ret.iif.minimumRequiredDSPVersion = "20110223"
        ret.DSPRecognizeString = "USB Serial Port (COM"
        ret.DSPUseFTDICodeForRecognition = True
        ret.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
        ret.iif.CamPowerThroughUSB = True
        ret.LaserWarmingUpTime = 120.0

        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2018, 4, 20))

        Return ret
    End Function

    Public Function Galmevia() As SolraVikSetting
        Dim ret As SolraVikSetting = Defaults(ElectronicType.Ruud)

        ret.name = "Galmevia"
        ret.SerialNumber = Galmevia_SerNr
        ret.HardwareNr = Galmevia_HardwareNr

        ret.triggerlevelOffset = -3.362150838
        ret.triggerlevelConstant = 1.062002958

        ret.DSPRS232FTDICode = "FTE4I3L7"

        ' Galmevia has six channels and no FL Orange. SWS carries 1, so 55/60/65 sit at position 0
        ' of each row, and FL Red carries 8 and gets 80/90/100 at position 7.
        ret.channels = {
           New channel("Trigger1", 0, Color.Gray, False, False), _
           New channel("FWS L", 130, Color.Black, True, False), _
           New channel("FWS R", 132, Color.Black, True, False), _
           New channel("SWS", 134, Color.Blue, True, 1, 0, 110), _
           New channel("FL Green", 136, Color.Green, True, 2, 0, 110), _
           New channel("FL Red", 138, Color.Red, True, 8, 0, 120)
           }
        ret.CytoUSBSettings.setPMTLevelPresets(
           New Byte() {55, 75, 75, 75, 75, 75, 75, 80},
           New Byte() {60, 85, 85, 85, 85, 85, 85, 90},
           New Byte() {65, 95, 95, 95, 95, 95, 95, 100}
        )
        ret.hasCurvature = True
        ret.hasVref = True

        ret.setHasPic(True)
        ret.PIC = New PICSettings
        ret.PIC.ConcentrationCounter = True
        ret.EnableHardwareConcentration = False
        ret.PIC.HallSensor = True
        ret.PIC.I2C = True
        ret.PIC.I2CAbsPressure = True
        ret.PIC.I2CDiffPressure = True
        ret.PIC.I2CPMTLevelControl = True
        ret.PIC.I2CSheathPump = True
        ret.PIC.I2CTemp_Sheath = True
        ret.PIC.I2CTemp_PMT = True
        ret.PIC.I2CTemp_Laser = True
        ret.PIC.I2CTemp_System = True
        ret.PIC.I2CSamplePump = True
        ret.PIC.I2CFTDIPowerSwitch = True
        ret.PIC.I2CExtPressure = False
        ret.PIC.DefaultSheathSpeed = 68.6
        ret.PIC.FlowThroughPressureSensors = True

        ret.hasDCSamplePump = True
        ret.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        ret.PIC.CytoSelector = False
        ret.hasBypassPinchValve = True

        ret.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)

        ret.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
        ret.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
        ret.hasSubmode = False
        ret.isShallowSub = False
        ret.hasWaterDetectionSensor = False
        ret.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        ret.PIC.WaterSensor = False

        ret.hasImageAndFlow = True
        ret.iif = New IIFSettings(ret.channels(3), 10.1F, 0, 16, 170496, -1)
        ret.iif.minimumRequiredDSPVersion = "20110223"
        ret.DSPRecognizeString = "USB Serial Port (COM"
        ret.DSPUseFTDICodeForRecognition = True
        ret.iif.RS232Handshaking = IO.Ports.Handshake.RequestToSend
        ret.iif.CamPowerThroughUSB = True
        ret.LaserWarmingUpTime = 120.0
        ' This is the only function that overrides a SensorLimits entry. IntRecharge is replaced
        ' by a new SensorLimit built from -6 and 700, and all other limits keep their defaults.
        ret.SensorLimits.IntRecharge = New SensorHealthLimits.SensorLimit(-6, 700)


        ret.machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 12, 5))


        Return ret
    End Function

#End Region


End Module
End Namespace
