' Builds one fixed configuration for each named instrument: each public function starts from the
' defaults for ElectronicType.Ruud, overwrites fields inside a With block, and returns the object.
' The steps follow a set order inside each function. The channel array is built first, because
' later lines reach channels by index and IIFSettings is handed .channels(3). PICSettings is
' created before any .PIC flag is set. Each iif property is set after its IIFSettings is
' constructed. The functions share no state; only the MelbeVex serial and hardware constants are
' declared here.
Imports System.Drawing
Imports System.IO.Ports
Imports SolraVik.CytoSettings.PIC

Namespace CytoSettings

Partial Public Module Machines

#Region "MelbeVex"
    ''' <summary>
    ''' Public constants so that MelbeVex below and any other caller read the same identifier
    ''' strings.
    ''' </summary>
    Public Const MelbeVex_SerNr = "CS-2012-44"
    Public Const MelbeVex_HardwareNr = "FTVKW2GGA"
    Public Function MelbeVex() As SolraVikSetting
        ' Defaults supplies every field these lines do not assign, so a field left out of a preset
        ' keeps the Ruud default rather than becoming empty.
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            .name = "MelbeVex"
            .SerialNumber = MelbeVex_SerNr
            .HardwareNr = MelbeVex_HardwareNr
            ' The three offsets are zeroed explicitly here, so this preset does not rely on
            ' whatever Defaults put in them.
            .OffsetInternalTemperature = 0
            .OffsetInternalVoltage = 0
            .OffsetPressure = 0
            .SampleCorespeed = 2.2
            ' ReDim without Preserve drops the channels from Defaults and leaves six empty slots,
            ' 0 to 5, so each of the six lines below must fill one.
            ReDim .channels(5)
            ' Two channel constructors appear: five arguments ending in two Booleans, or seven
            ' ending in a Boolean and three integers. Trigger-like channels pass 0 as the number,
            ' and signal channels count up from 130 in steps of 2.
            .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
            .channels(1) = New channel("FWS", 130, Color.Black, True, False)
            .channels(2) = New channel("SWS", 132, Color.Blue, True, 3, 0, 120)
            .channels(3) = New channel("2 FL Purple", 134, Color.Purple, True, 4, 0, 120)
            .channels(4) = New channel("FL Yellow", 136, Color.Yellow, True, 5, 0, 120)
            .channels(5) = New channel("FL Red", 138, Color.Red, True, 6, 0, 110)
            ' Every .PIC write below goes to the PICSettings created on the next line, so those
            ' writes have to come after it.
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            ' This flag belongs to the setting itself, not to PIC, so it is set apart from
            ' PIC.ConcentrationCounter.
            .EnableHardwareConcentration = False
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.DefaultSheathSpeed = 60.4
            .PIC.I2CSamplePump = True
            .PIC.CytoSelector = True
            ' The four numbered trays use the six-argument constructor with two hex bytes, while
            ' the beads tray uses five arguments with one hex byte.
            Dim TraySettings01 = New CytoSelectorTray("Tray 1", &HF6, &HF5, 40, 60, 145)
            Dim TraySettings02 = New CytoSelectorTray("Tray 2", &HF3, &HEE, 60, 36, 180)
            Dim TraySettings03 = New CytoSelectorTray("Tray 3", &HED, &HEB, 70, 38, 200)
            Dim TraySettings04 = New CytoSelectorTray("Tray 4", &HDE, &HDD, 105, 32, 270)
            Dim CleaningTray = New CytoSelectorTray("Beads tray", &HDB, 124, 0, 300)

            ' The trays are passed in array order: trays 1 to 4 first, then the beads tray last.
            .PIC.CytoSelectorSettings = New PIC.CytoSelector_settings(
                {TraySettings01, TraySettings02, TraySettings03, TraySettings04, CleaningTray})
            .hasDualLaserDistance = True
            ' Index 5 is "FL Red" in the array built above, so if the channels are reordered this
            ' index must move with them.
            .channels(5).DualFocus = True
            .hasDCSamplePump = True
            ' All eight presets in this module pass the same three arguments to DCSamplePump.
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            ' Output 0 is typed as the bypass pinch valve and hidden, and each preset that does
            ' this also sets hasBypassPinchValve to True.
            .digitalOutputs(0).name = "Bypass PinchValve"
            .digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            .digitalOutputs(0).Visible = False
            .hasBypassPinchValve = True
            .hasVref = True
            .LaserWarmingUpTime = 120
            ' Three arrays of equal length. In every call in this module each position rises or
            ' stays level from the first array to the third, e.g. position 3 here goes 90, 105,
            ' 115.
            .CytoUSBSettings.setPMTLevelPresets({0, 0, 70, 90, 90, 90}, {0, 0, 80, 105, 105, 100}, {0, 0, 86, 115, 115, 110})
            ' Each preset assigns machineConfigurationRelease as its last step before returning.
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2012, 10, 21))
        End With
        Return m
    End Function
#End Region

#Region "TORTEZO"
    Public Function TORTEZO() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            .name = "TORTEZO"
            .SampleCorespeed = 2.2
            ' Assigning an array literal replaces the whole channels array, giving ten slots, 0 to
            ' 9. DSP and Trigger2 use number 0 like Trigger1, and "FL Red 2" takes 146, after "FL
            ' Red" at 140.
            .channels = {
                New channel("Trigger1", 0, Color.Gray, False, False),
                New channel("FWS R", 130, Color.Black, True, False),
                New channel("FWS L", 132, Color.Black, True, False),
                New channel("SWS", 134, Color.Blue, True, 3, 0, 110),
                New channel("FL Yellow", 136, Color.GreenYellow, True, 4, 0, 110),
                New channel("FL Orange", 138, Color.Orange, True, 5, 0, 110),
                New channel("FL Red", 140, Color.Red, True, 6, 0, 120),
                New channel("DSP", 0, Color.Gray, False, False), New channel("Trigger2", 0, Color.Gray, False, False), New channel("FL Red 2", 146, Color.Purple, True, 6, 0, 120)}
            .hasCurvature = True

            'Added a blue laser 30-8-2010
            .channels(6).LaserColor = channel.LaserColorEnum.Blue488
            ' LaserColor is set apart from the Color given to the constructor. It must come after
            ' the array literal, which would otherwise replace these channel objects.
            .channels(9).LaserColor = channel.LaserColorEnum.Red642

            'Added PMTLevel
            'PMTLevels in dB
            .CytoUSBSettings.setPMTLevelPresets( _
                        {0, 0, 66, 75, 59, 88, 0, 0}, _
                        {0, 0, 66, 85, 69, 100, 0, 0}, _
                        {0, 0, 76, 95, 79, 110, 0, 0})

            ' TORTEZO, Welmelor and Jalrevan each set this offset and constant pair to their own
            ' values, while Mireto_Demo sets only the offset, to 0.
            .triggerlevelOffset = -5.800698324
            .triggerlevelConstant = 1.069229379

            .SerialNumber = TORTEZO_SerNr
            .HardwareNr = TORTEZO_HardwareNr
            ' Same order as in the other presets: setHasPic, then a new PICSettings, then its
            ' flags.
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CSamplePump = True
            .PIC.I2CTemp_System = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.DefaultSheathSpeed = 63.9
            ' I2CExtPressure is False here and hasPressureSensor is False further down. Each
            ' preset that sets both keeps them equal, and GARVILIO sets both to True.
            .PIC.I2CExtPressure = False

            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            ' Configure sets each output in one call, where other presets assign fields one at a
            ' time. Output 4 is not touched, so it keeps its value from Defaults.
            .digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            .digitalOutputs(1).Configure("Deflate PinchValve", False, digitalOutput.DI_Type.DeflatePinchValve)
            .digitalOutputs(2).Configure("Beads PinchValve", False, digitalOutput.DI_Type.BeadsPinchValve)
            .digitalOutputs(3).Configure("External PinchValve", False, digitalOutput.DI_Type.ExternalPinchValve)
            .digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            .digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)

            .hasBypassPinchValve = True
            .hasExternalPinchValve = True

            ' A new BeadsModuleOptionsT replaces any beads options from Defaults before its three
            ' counts are set. Only TORTEZO sets these.
            .BeadsOptions = New BeadsModuleOptionsT
            .BeadsOptions.InsertMuL = 1
            .BeadsOptions.ReverseTransportNumMagnets = 4
            .BeadsOptions.TransportToInjectorNumMagnets = 3

            .hasVref = True

            'Nieuwe iif
            .hasImageAndFlow = True
            ' The six-argument IIFSettings overload takes the channel object itself. Index 3 is
            ' "SWS" in the literal above, so this line must follow it.
            .iif = New IIFSettings(.channels(3), 12.04, 0, 16, 170496, -1)
            .iif.minimumRequiredDSPVersion = "20110223" 'Nodig voor drukherkenning via beads mode
            .iif.CamPowerThroughUSB = True

            ' All six presets that set DSPRecognizeString use this same text. The FTDI code is per
            ' machine, and DSPUseFTDICodeForRecognition switches recognition to use it.
            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPRS232FTDICode = "FTDBKZNX"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Handshake.RequestToSend

            .LaserWarmingUpTime = 100
            .FlushTime = 50
            .OffsetInternalTemperature = 0
            ' isShallowSub is True only in TORTEZO. Welmelor and Jalrevan set it to False, and the
            ' other presets leave it as Defaults has it.
            .isShallowSub = True

            .hasSubmode = False

            .hasWaterDetectionSensor = True
            ' PICDirect is the connection chosen in every preset that sets one, even where
            ' hasWaterDetectionSensor is False.
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = True

            .hasPressureSensor = False

            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2017, 3, 10))
        End With
        Return m
    End Function
#End Region

#Region "Mellador"

    ''' <summary>
    ''' Five channels and no LaserColor or BeadsOptions changes; the iif uses the sixteen-argument
    ''' overload.
    ''' </summary>
    Public Function Mellador() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            .name = "Mellador"
            .SampleCorespeed = 2.2
            ' ReDim .channels(4) makes five slots, 0 to 4, so the highest index used below is 4.
            ReDim .channels(4)
            .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
            .channels(1) = New channel("FWS R", 130, Color.Black, True, False)
            .channels(2) = New channel("FWS L", 132, Color.Black, True, False)
            .channels(3) = New channel("SWS", 134, Color.Blue, True, 3, 0, 120)
            .channels(4) = New channel("FL Red", 136, Color.Red, True, 5, 0, 110)
            .hasCurvature = True


            .SerialNumber = Mellador_SerNr
            .HardwareNr = Mellador_HardwareNr
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CSamplePump = True
            .PIC.I2CTemp_System = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.DefaultSheathSpeed = 61.6
            .PIC.I2CExtPressure = False
            ' PIC.WaterSensor is set False here early, matching hasWaterDetectionSensor further
            ' down.
            .PIC.WaterSensor = False

            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            .digitalOutputs(0).name = "Bypass PinchValve"
            .digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            .digitalOutputs(0).Visible = False
            .hasBypassPinchValve = True

            ' Only name and type are assigned for outputs 6 and 5, so their Visible keeps its
            ' Defaults value. GARVILIO, Mireto_PELSAVIK, Welmelor and Jalrevan do the same.
            .digitalOutputs(6).name = "DSP setup"
            .digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            .digitalOutputs(5).name = "DSP reset"
            .digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset


            .hasVref = True

            ' Sixteen-argument overload, with .channels(3) ("SWS") as the twelfth argument.
            ' Welmelor passes the same values except 0.41875 in place of 0.67, and Mireto_PELSAVIK
            ' passes 0 in place of -6 as its second value.
            .iif = New IIFSettings(0, -6, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(3), True, 170496, 0.67, 460800)

            .iif.minimumRequiredDSPVersion = "20110223" 'Nodig voor drukherkenning via beads mode
            .iif.CamPowerThroughUSB = True

            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPRS232FTDICode = "FTGAMCT9"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Handshake.RequestToSend

            ' BitDepth is changed after construction, so the value from the constructor is
            ' overwritten. Only Mellador sets it.
            .iif.BitDepth = BitDepth.Mono16

            .hasImageAndFlow = True
            .LaserWarmingUpTime = 100
            .FlushTime = 50

            ' OffsetInternalTemperature is zeroed explicitly, as in MelbeVex, TORTEZO, Welmelor
            ' and Jalrevan.
            .OffsetInternalTemperature = 0

            ' These presets hold the same values as Jalrevan's, with one value per position across
            ' six positions.
            .CytoUSBSettings.setPMTLevelPresets(
                            {0, 0, 66, 75, 59, 88},
                            {0, 0, 66, 85, 69, 100},
                            {0, 0, 76, 95, 79, 110})

            ' hasSubmode is False here, as in every preset that sets it except GARVILIO.
            .hasSubmode = False
            .hasWaterDetectionSensor = False
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .hasPressureSensor = False

            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2014, 1, 20, 0, 0, 0))
        End With
        Return m
    End Function
#End Region

#Region "Mireto_Demo"
    ''' <summary>
    ''' The smallest preset: six channels, a sample pump and Vref, with no PIC, no iif and no
    ''' digital output changes.
    ''' </summary>
    Public Function MireTo_Demo() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            ' The stored name is "Mireto", not the function name, so code that looks a preset up
            ' by name must use this string.
            .name = "Mireto"
            .HardwareNr = MireTo_Demo_HardwareNr
            .SerialNumber = MireTo_Demo_SerNr
            ' SampleCorespeed is 2 here, while every other preset in this module uses 2.2.
            .SampleCorespeed = 2
            ReDim .channels(5)
            ' All six channels use the five-argument constructor, so none of them takes the three
            ' integers the other presets give to their signal channels.
            .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
            .channels(1) = New channel("FWS", 130, Color.Black, True, False)
            .channels(2) = New channel("SWS", 132, Color.Blue, True, False)
            .channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, False)
            .channels(4) = New channel("FL Orange", 136, Color.Orange, True, False)
            .channels(5) = New channel("FL Red", 138, Color.Red, True, False)

            ' Only this preset sets sampleSpeedRatio, and hasExternalSupply below is also set
            ' nowhere else in this module.
            .sampleSpeedRatio = 0.00793
            ' Setting triggerlevelOffset to 0 replaces the Defaults value explicitly. Unlike
            ' TORTEZO, Welmelor and Jalrevan, triggerlevelConstant is not set here.
            .triggerlevelOffset = 0 'Dit was 1.2. 1.7-10-2008: Aangepast omdat anders rijst vooraan niet wordt gedetecteerd bij de proefmetingen
            .hasExternalSupply = True
            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)
            .hasVref = True
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2011, 2, 4))
        End With
        Return m
    End Function
#End Region

#Region "Mireto_GARVILIO"
    ''' <summary>
    ''' Like Jalrevan's seven channels, plus turn-on timer, power mode, submode timing and pressure
    ''' sensor settings that only this preset sets.
    ''' </summary>
    Public Function MireTo_GARVILIO() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            .name = "GARVILIO"
            .SampleCorespeed = 2.2
            ' Seven slots, 0 to 6. Jalrevan gives its signal channels the integers 3 to 6 in
            ' channel order, but here SWS gets 4, FL Yellow 6, FL Orange 5 and FL Red 3.
            .channels = {
                New channel("Trigger1", 0, Color.Gray, False, False),
                New channel("FWS R", 130, Color.Black, True, False),
                New channel("FWS L", 132, Color.Black, True, False),
                New channel("SWS", 134, Color.Blue, True, 4, 0, 110),
                New channel("FL Yellow", 136, Color.GreenYellow, True, 6, 0, 120),
                New channel("FL Orange", 138, Color.Orange, True, 5, 0, 110),
                New channel("FL Red", 140, Color.Red, True, 3, 0, 110)
                }

            'Added PMTLevel
            '30-9-2016 for both PMT channel and Sprio channel respectively for Powertype FC and CO2
            .CytoUSBSettings.setPMTLevelPresets({75, 75, 75, 55, 75, 80, 75, 75}, {85, 85, 85, 60, 85, 90, 85, 85}, {95, 95, 95, 65, 95, 100, 95, 95})

            .hasCurvature = True
            .SerialNumber = MireTo_GARVILIO_SerNr
            .HardwareNr = MireTo_GARVILIO_HardwareNr
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True              'New pressure
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CSamplePump = True
            .PIC.I2CTemp_System = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.DefaultSheathSpeed = 58
            ' I2CExtPressure True goes with hasPressureSensor True further down, the only preset
            ' in this module with both enabled.
            .PIC.I2CExtPressure = True
            .PIC.WaterSensor = True
            ' TurnOnTimer, its polarity and ExternalSupplyPower are set in no other preset, so
            ' elsewhere they keep whatever PICSettings starts with.
            .PIC.TurnOnTimer = True
            .PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal
            .PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_noExternalSupply

            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            .digitalOutputs(0).name = "Bypass PinchValve"
            .digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            .digitalOutputs(0).Visible = False
            .hasBypassPinchValve = True

            .digitalOutputs(6).name = "DSP setup"
            .digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            .digitalOutputs(5).name = "DSP reset"
            .digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            .hasVref = True

            'Nieuwe iif
            .iif = New IIFSettings(.channels(3), 11.7, -6, 10, 170496, -1)
            .iif.minimumRequiredDSPVersion = "20110223" 'Nodig voor drukherkenning via beads mode
            .iif.CamPowerThroughUSB = True

            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPRS232FTDICode = "FTFBXH2D"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Handshake.RequestToSend

            ' The three submode state times go together with hasSubmode = True below, which only
            ' GARVILIO sets.
            .State1SubModeTime = 40
            .State2SubModeTime = 50
            .State3SubModeTime = 50
            .hasImageAndFlow = True
            .LaserWarmingUpTime = 120

            .hasSubmode = True

            .hasWaterDetectionSensor = True
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect

            ' Pairs with PIC.I2CExtPressure = True set earlier.
            .hasPressureSensor = True

            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 12, 22, 0, 0, 0))
        End With
        Return m
    End Function
#End Region

#Region "Mireto_PELSAVIK"
    ''' <summary>
    ''' Six channels of five arguments each, a smaller set of PIC flags, and an iif whose channel
    ''' argument is not "SWS".
    ''' </summary>
    Public Function Mireto_PELSAVIK() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            ' The stored name "VELNENIA_PELSAVIK" differs from the function name, so name lookups
            ' must use this string.
            .name = "VELNENIA_PELSAVIK"
            .SampleCorespeed = 2.2
            ReDim .channels(5)
            .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
            .channels(1) = New channel("FWS", 130, Color.Black, True, False)
            .channels(2) = New channel("SWS", 132, Color.Blue, True, False)
            .channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, False)
            .channels(4) = New channel("FL Orange", 136, Color.Orange, True, False)
            .channels(5) = New channel("FL Red", 138, Color.Red, True, False)
            .SerialNumber = Mireto_PELSAVIK_SerNr
            .HardwareNr = Mireto_PELSAVIK_HardwareNr
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            ' Only these PIC flags are enabled, so pump, PMT-level and the other temperature flags
            ' keep their PICSettings start values.
            .PIC.I2CTemp_Sheath = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)
            .digitalOutputs(0).name = "Bypass PinchValve"
            .digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            .digitalOutputs(0).Visible = False
            .hasBypassPinchValve = True

            .digitalOutputs(6).name = "DSP setup"
            .digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            .digitalOutputs(5).name = "DSP reset"
            .digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset
            .hasVref = True
            ' Here .channels(3) is "FL Yellow", because this preset has a single FWS channel at
            ' index 1, which moves every later index down by one.
            .iif = New IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(3), True, 170496, 0.67, 460800)
            .iif.minimumRequiredDSPVersion = "20110223" 'Nodig voor drukherkenning via beads mode
            .iif.RS232Handshaking = Handshake.RequestToSend
            ' Brightness is set only in this preset, while CamPowerThroughUSB, set by the other
            ' iif presets, is left unset here.
            .iif.Brightness = 11

            .DSPRecognizeString = "USB Serial Port (COM"
            ' An FTDI code is assigned, but DSPUseFTDICodeForRecognition is not, so whether the
            ' code is used depends on Defaults.
            .DSPRS232FTDICode = "FTE4I37P"
            .hasImageAndFlow = True
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2013, 5, 28))
        End With
        Return m
    End Function
#End Region

#Region "Welmelor"

    ''' <summary>
    ''' Same ten-channel layout as TORTEZO, with an external pinch valve on output 1 and the
    ''' sixteen-argument iif constructor.
    ''' </summary>
    Public Function Welmelor() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            .name = "Welmelor"
            .SampleCorespeed = 2.2
            .channels = {
                New channel("Trigger1", 0, Color.Gray, False, False),
                New channel("FWS R", 130, Color.Black, True, False),
                New channel("FWS L", 132, Color.Black, True, False),
                New channel("SWS", 134, Color.Blue, True, 3, 0, 120),
                New channel("FL Yellow", 136, Color.GreenYellow, True, 4, 0, 110),
                New channel("FL Orange", 138, Color.Orange, True, 5, 0, 110),
                New channel("FL Red", 140, Color.Red, True, 6, 0, 120),
                New channel("DSP", 0, Color.Gray, False, False), New channel("Trigger2", 0, Color.Gray, False, False), New channel("FL Red 2", 146, Color.Purple, True, 6, 0, 120)}

            .hasCurvature = True

            'Added a blue laser 30-8-2010
            .channels(6).LaserColor = channel.LaserColorEnum.Blue488
            ' Same index dependency as in TORTEZO: 6 is "FL Red" and 9 is "FL Red 2", with DSP and
            ' Trigger2 holding 7 and 8.
            .channels(9).LaserColor = channel.LaserColorEnum.Red642

            .SerialNumber = Welmelor_SerNr
            .HardwareNr = Welmelor_HardwareNr
            ' Welmelor sets its own trigger pair, close to TORTEZO's and Jalrevan's but not the
            ' same.
            .triggerlevelOffset = -6.894860335
            .triggerlevelConstant = 1.070095301
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CSamplePump = True
            .PIC.I2CTemp_System = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.DefaultSheathSpeed = 69.8
            .PIC.I2CExtPressure = False

            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            .digitalOutputs(0).name = "Bypass PinchValve"
            .digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            .digitalOutputs(0).Visible = False
            .hasBypassPinchValve = True
            ' Output 1 is visible, unlike the hidden bypass on output 0, and it is paired with
            ' hasExternalPinchValve. Jalrevan repeats this.
            .digitalOutputs(1).name = "External PinchValve"
            .digitalOutputs(1).type = digitalOutput.DI_Type.ExternalPinchValve
            .digitalOutputs(1).Visible = True
            .hasExternalPinchValve = True


            .digitalOutputs(6).name = "DSP setup"
            .digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            .digitalOutputs(5).name = "DSP reset"
            .digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            .hasVref = True

            'Nieuwe iif
            .iif = New IIFSettings(0, -6, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(3), True, 170496, 0.41875, 460800)
            ' The iif properties are set after the constructor above, so they overwrite anything
            ' the constructor set for these fields.
            .iif.minimumRequiredDSPVersion = "20110223" 'Nodig voor drukherkenning via beads mode
            .iif.CamPowerThroughUSB = True
            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPRS232FTDICode = "FTGAMDZR"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Handshake.RequestToSend

            .hasImageAndFlow = True
            .LaserWarmingUpTime = 100
            .FlushTime = 50

            .OffsetInternalTemperature = 0

            ' Six entries per array. Position 2, for example, rises 60, 64, 66 across the three
            ' presets.
            .CytoUSBSettings.setPMTLevelPresets(
                        {0, 0, 60, 75, 59, 88}, {0, 0, 64, 84, 71, 105}, {0, 0, 66, 95, 79, 110})

            ' isShallowSub is False here, as in Jalrevan; only TORTEZO sets it True.
            .isShallowSub = False

            .hasSubmode = False

            ' This is kept equal to hasWaterDetectionSensor below. Every preset here that sets
            ' both flags gives them the same value, True for TORTEZO and GARVILIO and False
            ' elsewhere.
            .PIC.WaterSensor = False

            .hasWaterDetectionSensor = False
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .hasPressureSensor = False

            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2016, 4, 26))
        End With
        Return m
    End Function
#End Region

#Region "Jalrevan"

    ''' <summary>
    ''' Seven channels like GARVILIO, but "FWS L" comes before "FWS R", the reverse of TORTEZO,
    ''' Mellador, GARVILIO and Welmelor.
    ''' </summary>
    Public Function Jalrevan() As SolraVikSetting
        Dim m = Defaults(ElectronicType.Ruud)
        With m
            .name = "Jalrevan"
            .SerialNumber = Jalrevan_SerNr
            .HardwareNr = Jalrevan_HardwareNr


            .SampleCorespeed = 2.2
            ' The array literal replaces the Defaults channels with seven slots, 0 to 6. Index 3,
            ' "SWS", is later passed to IIFSettings.
            .channels = {
                            New channel("Trigger1", 0, Color.Gray, False, False),
                             New channel("FWS L", 130, Color.Black, True, False),
                             New channel("FWS R", 132, Color.Black, True, False),
                             New channel("SWS", 134, Color.Blue, True, 3, 0, 120),
                             New channel("FL Yellow", 136, Color.GreenYellow, True, 4, 0, 120),
                             New channel("FL Orange", 138, Color.Orange, True, 5, 0, 120),
                             New channel("FL Red", 140, Color.Red, True, 6, 0, 110)
                          }

            .hasCurvature = True
            ' Jalrevan's own trigger offset and constant, different from TORTEZO's and Welmelor's.
            .triggerlevelOffset = -5.728268156
            .triggerlevelConstant = 1.073887611
            .setHasPic(True)
            .PIC = New PICSettings
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.HallSensor = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CSamplePump = True
            .PIC.I2CTemp_System = True
            .PIC.I2CFTDIPowerSwitch = True
            ' Every preset with a PIC sets its own DefaultSheathSpeed except Mireto_PELSAVIK; the
            ' values shown run from 58 to 69.8.
            .PIC.DefaultSheathSpeed = 69.4
            .PIC.I2CExtPressure = False

            .hasDCSamplePump = True
            .DCSamplePump = New Calibration.SamplePump.DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            .digitalOutputs(0).name = "Bypass PinchValve"
            .digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            .digitalOutputs(0).Visible = False
            .hasBypassPinchValve = True
            .digitalOutputs(1).name = "External PinchValve"
            .digitalOutputs(1).type = digitalOutput.DI_Type.ExternalPinchValve
            .digitalOutputs(1).Visible = True
            .hasExternalPinchValve = True


            .digitalOutputs(6).name = "DSP setup"
            .digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            .digitalOutputs(5).name = "DSP reset"
            .digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            .hasVref = True

            'Nieuwe iif
            .iif = New IIFSettings(.channels(3), 11.7, 0, 16, 170496, -1)
            ' The six-argument IIFSettings above matches GARVILIO's first two values (the channel
            ' and 11.7), differs in the next two (0 and 16 versus -6 and 10), and shares 170496
            ' and -1.
            .iif.minimumRequiredDSPVersion = "20110223" 'Nodig voor drukherkenning via beads mode
            .iif.CamPowerThroughUSB = True
            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPRS232FTDICode = "FTFBXGWE"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Handshake.RequestToSend

            .hasImageAndFlow = True
            .LaserWarmingUpTime = 100
            .FlushTime = 50

            .OffsetInternalTemperature = 0

            ' The same three arrays as Mellador, and the first six positions of TORTEZO's
            ' eight-entry arrays.
            .CytoUSBSettings.setPMTLevelPresets(
                        {0, 0, 66, 75, 59, 88}, {0, 0, 66, 85, 69, 100}, {0, 0, 76, 95, 79, 110})

            .isShallowSub = False

            .hasSubmode = False

            ' Kept equal to hasWaterDetectionSensor on the line after it.
            .PIC.WaterSensor = False

            .hasWaterDetectionSensor = False
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .hasPressureSensor = False

            ' Assigned last, like every other preset, after all hardware fields are set.
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2019, 2, 1))
        End With
        Return m
    End Function
#End Region

End Module

End Namespace
