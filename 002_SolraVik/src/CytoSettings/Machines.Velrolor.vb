Imports System.IO.Ports
Imports SolraVik.Calibration.SamplePump
Imports SolraVik.CytoSettings.PIC
Imports SolraVik.CytoSettings.Serial
Imports SolraVik.PMTController.Settings
Imports SolraVik.Serializing
Imports System.Xml.Serialization

Namespace CytoSettings
Partial Public Module Machines

    'INITIALISATION PROCEDURE FOLLOWS

#Region "Initialisation Procedure per type"

    ''' <summary>
    ''' This builds the VelrolorI setting. It starts from the Ruud defaults, then overrides
    ''' identity, trigger level calibration, seven channels, PIC sensors, pinch valves, an external
    ''' pump, a ten-tray CytoSelector and image-in-flow.
    ''' </summary>
    Public Function VelrolorI() As SolraVikSetting
        'initialize a default setting
        VelrolorI = Defaults(ElectronicType.Ruud)

        'change the default to match this machine
        With VelrolorI
            .name = "VELROLOR I"
            .SerialNumber = VelrolorI_SerNr
            .HardwareNr = VelrolorI_HardwareNr
            ' The offset and constant form a per-instrument pair. The V10 functions set neither
            ' and keep the Defaults values.
            .triggerlevelOffset = -3.80849162
            .triggerlevelConstant = 1.056441012
            .DSPRS232FTDICode = "FTYQBWWI"
            .SampleCorespeed = 2.2

            ' The order of this list fixes each channel's index. The IIF settings further down
            ' take .channels(3), which is the fourth entry, "SWS". Inserting or removing an entry
            ' before it changes which channel IIFSettings receives. The list must also be assigned
            ' before iif is built.
            .channels = New channel() _
                        {New channel("Trigger1", &H0, Color.Gray, False, False),
                         New channel("FWS L", &H82, Color.Black, True, False),
                         New channel("FWS R", &H84, Color.Black, True, False),
                         New channel("SWS", &H86, Color.Blue, True, &H2, &H0, 110),
                         New channel("FL Yellow", &H88, Color.Yellow, True, &H8, &H0, 120),
                         New channel("FL Orange", &H8A, Color.Orange, True, &H3, &H0, 110),
                         New channel("FL Red", &H8C, Color.Red, True, &H1, &H0, 110)}

            ' These are three presets of eight values each, compared by position. Each position
            ' rises across the presets: 75, 85, 95 for most positions, 55, 60, 65 at position 1,
            ' and 80, 90, 100 at position 7. Every call in this file passes three arrays of eight.
            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            'special configurations (do not likely change between different machines of a type or serial number
            .hasCurvature = True
            .hasVref = True

            'special configurations for Shallow SolraVik    
            .setHasPIC(True)
            ' This replaces whatever PIC object Defaults or setHasPIC left, so every PIC member
            ' has to be assigned below this line. A PIC flag set above it would be discarded.
            ' Settings outside PIC, such as hasCurvature and hasVref, are not affected.
            .PIC = New PICSettings()
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.HallSensor = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.I2CSamplePump = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 68.2
            .PIC.FlowThroughPressureSensors = True
            .hasDCSamplePump = True
            ' The third argument, 7.0 / 100000, evaluates to 0.00007. Every Ruud machine in this
            ' file passes the same three arguments.
            .DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 7.0 / 100000)
            .PIC.CytoSelector = False
            ' The Item index selects the output slot. Slots not configured here keep whatever
            ' Defaults gave them, and slots 2 to 4 are left untouched on this machine.
            .digitalOutputs.Item(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            .digitalOutputs.Item(1).Configure("External PinchValve", False, digitalOutput.DI_Type.ExternalPinchValve)
            .digitalOutputs.Item(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            .digitalOutputs.Item(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
            .hasBypassPinchValve = True
            .hasExternalPinchValve = True
            .hasExternalPump = True
            .ExternalPumpTime_OverlapWithNormalFlush = 15
            ' This assignment comes after the CytoSelector = False above, so the setting ends with
            ' CytoSelector on.
            .PIC.CytoSelector = True
            ' There are ten trays, numbered 1 to 10 to match their names. Single-digit names carry
            ' two spaces so that every name is seven characters long. The fourth argument rises by
            ' 5 per tray, from 10 to 55. Only tray 1 has 50 as its last argument; the others have
            ' 10.
            .PIC.CytoSelectorSettings = New PIC.CytoSelector_settings(
                New CytoSelectorTray() {
                    New CytoSelectorTray("Tray  1", 1, 0, 10, 5, 50),
                    New CytoSelectorTray("Tray  2", 2, 0, 15, 5, 10),
                    New CytoSelectorTray("Tray  3", 3, 0, 20, 5, 10),
                    New CytoSelectorTray("Tray  4", 4, 0, 25, 5, 10),
                    New CytoSelectorTray("Tray  5", 5, 0, 30, 5, 10),
                    New CytoSelectorTray("Tray  6", 6, 0, 35, 5, 10),
                    New CytoSelectorTray("Tray  7", 7, 0, 40, 5, 10),
                    New CytoSelectorTray("Tray  8", 8, 0, 45, 5, 10),
                    New CytoSelectorTray("Tray  9", 9, 0, 50, 5, 10),
                    New CytoSelectorTray("Tray 10", 10, 0, 55, 5, 10)})

            .isShallowSub = False
            .hasSubmode = False
            .hasWaterDetectionSensor = False
            ' Every function here sets hasWaterDetectionSensor and PIC.WaterSensor to the same
            ' value. Keep them matching when changing either.
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = False

            'special configuration for IIF
            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(channel:=.channels(3), laserEnergy:=12.04, minumumParticleSize:=0, maximumParticleSize:=16, timeBaseAndCycle:=170496, MaxTriggers:=-1)
            ' iif is created on the line above from .channels(3), so this line and the other iif
            ' members must follow it. MaxTriggers is -1 on every Ruud machine in this file, and 9
            ' or 14 on the V10 ones.
            .iif.minimumRequiredDSPVersion = "20110223"
            .DSPRecognizeString = "USB Serial Port (COM"
            ' Every machine here that turns this on also sets DSPRS232FTDICode at the top. Keep
            ' the two together when copying a block.
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Ports.Handshake.RequestToSend
            .iif.CamPowerThroughUSB = True

            ' 2 * 60 evaluates to 120. Every machine in this file uses the same value.
            .LaserWarmingUpTime = 2 * 60

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2017, month:=5, day:=8))

        End With
    End Function

    ''' <summary>
    ''' This builds the ULCOII setting, whose name property reads "ZENDENIX II". Compared with
    ''' VelrolorI, it adds a deflate valve on slot 2, a water sensor and shallow-sub mode, and it
    ''' has no external pump or CytoSelector trays.
    ''' </summary>
    Public Function ULCOII() As SolraVikSetting
        'initialize a default setting
        ULCOII = Defaults(ElectronicType.Ruud)

        'change the default to match this machine
        With ULCOII
            .name = "ZENDENIX II"
            .SerialNumber = ULCOII_SerNr
            .HardwareNr = ULCOII_HardwareNr
            .triggerlevelOffset = -4.168687151
            .triggerlevelConstant = 1.064484062
            .DSPRS232FTDICode = "FTU7H7Q7"
            .SampleCorespeed = 2.2

            .channels = New channel() _
                        {New channel("Trigger1", &H0, Color.Gray, False, False),
                         New channel("FWS L", &H82, Color.Black, True, False),
                         New channel("FWS R", &H84, Color.Black, True, False),
                         New channel("SWS", &H86, Color.Blue, True, &H2, &H0, 110),
                         New channel("FL Yellow", &H88, Color.Yellow, True, &H8, &H0, 120),
                         New channel("FL Orange", &H8A, Color.Orange, True, &H3, &H0, 110),
                         New channel("FL Red", &H8C, Color.Red, True, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            'special configurations (do not likely change between different machines of a type or serial number
            .hasCurvature = True
            .hasVref = True

            'special configurations for Shallow SolraVik    
            .setHasPIC(True)
            .PIC = New PICSettings()
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.HallSensor = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.I2CSamplePump = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 69
            .PIC.FlowThroughPressureSensors = True
            .hasDCSamplePump = True
            .DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 7.0 / 100000)
            .PIC.CytoSelector = False
            .digitalOutputs.Item(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            .digitalOutputs.Item(1).Configure("External PinchValve", False, digitalOutput.DI_Type.ExternalPinchValve)
            ' Slot 2 carries the deflate valve on this machine, while VelrolorII puts the deflate
            ' valve on slot 1. Take slot indices from the machine being configured, not from a
            ' neighbouring function.
            .digitalOutputs.Item(2).Configure("Deflate PinchValve", False, digitalOutput.DI_Type.DeflatePinchValve)
            .digitalOutputs.Item(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            .digitalOutputs.Item(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
            .hasBypassPinchValve = True
            .hasExternalPinchValve = True

            .isShallowSub = True
            .hasSubmode = False
            .hasWaterDetectionSensor = True
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = True

            'special configuration for IIF
            .hasImageAndFlow = True

            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(channel:=.channels(3), laserEnergy:=12.04, minumumParticleSize:=0, maximumParticleSize:=16, timeBaseAndCycle:=170496, MaxTriggers:=-1)
            .iif.minimumRequiredDSPVersion = "20110223"
            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Ports.Handshake.RequestToSend
            .iif.CamPowerThroughUSB = True

            .LaserWarmingUpTime = 2 * 60

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2017, month:=1, day:=18))

        End With
    End Function

    ''' <summary>
    ''' This builds VelrolorII: an external battery with a voltage sensor, a turn-on timer, a
    ''' deflate valve on slot 1, a water sensor, shallow-sub mode and a laser energy of 8.53.
    ''' </summary>
    Public Function VelrolorII() As SolraVikSetting
        'initialize a default setting
        VelrolorII = Defaults(ElectronicType.Ruud)

        'change the default to match this machine
        With VelrolorII
            .name = "VELROLOR II"
            .SerialNumber = VelrolorII_SerNr
            .HardwareNr = VelrolorII_HardwareNr
            .triggerlevelOffset = -4.195111732
            .triggerlevelConstant = 1.059511995
            .DSPRS232FTDICode = "FTU7H6W8"
            .SampleCorespeed = 2.2

            .channels = New channel() _
                        {New channel("Trigger1", &H0, Color.Gray, False, False),
                         New channel("FWS L", &H82, Color.Black, True, False),
                         New channel("FWS R", &H84, Color.Black, True, False),
                         New channel("SWS", &H86, Color.Blue, True, &H2, &H0, 110),
                         New channel("FL Yellow", &H88, Color.Yellow, True, &H8, &H0, 120),
                         New channel("FL Orange", &H8A, Color.Orange, True, &H3, &H0, 110),
                         New channel("FL Red", &H8C, Color.Red, True, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            'special configurations (do not likely change between different machines of a type or serial number
            .hasCurvature = True
            .hasVref = True

            ' The battery flags live outside PIC, so they survive the new PICSettings below. The
            ' matching supply mode, which is on PIC, is set only after it.
            .hasExternalBatterie = True
            .hasExtBatteryVoltageSensor = True

            'special configurations for Shallow SolraVik    
            .setHasPIC(True)
            .PIC = New PICSettings()
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.HallSensor = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.I2CSamplePump = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 70.6
            .PIC.FlowThroughPressureSensors = True
            ' Only VelrolorII enables the turn-on timer. Its polarity and external supply mode
            ' have to be set after the new PICSettings to take effect.
            .PIC.TurnOnTimer = True
            .PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal
            .PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_ExternalSupply
            .hasDCSamplePump = True
            .DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 7.0 / 100000)
            .PIC.CytoSelector = False
            .digitalOutputs.Item(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            ' Here slot 1 is the deflate valve. On VelrolorI and ULCOII, slot 1 is the external
            ' pinch valve.
            .digitalOutputs.Item(1).Configure("Deflate PinchValve", False, digitalOutput.DI_Type.DeflatePinchValve)
            .digitalOutputs.Item(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            .digitalOutputs.Item(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
            .hasBypassPinchValve = True

            .PIC.CytoSelector = False

            .isShallowSub = True
            .hasSubmode = False
            .hasWaterDetectionSensor = True
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = True


            'special configuration for IIF
            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(.channels(3), 8.53, 0, 16, 170496, -1)
            ' The constructor above takes its arguments by position, in the same order as the
            ' named calls: channel .channels(3), laser energy 8.53, particle sizes 0 to 16, time
            ' base 170496, and MaxTriggers -1.
            .iif.minimumRequiredDSPVersion = "20110223"
            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Ports.Handshake.RequestToSend
            .iif.CamPowerThroughUSB = True

            .LaserWarmingUpTime = 2 * 60

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2017, month:=5, day:=17))

        End With
    End Function

    Public Const Privonia_SerNr = "CS-2016-82"
    Public Const Privonia_HardwareNr = "FT19RCCYA"

    ''' <summary>
    ''' This builds Privonia, a Ruud machine with no DSPRS232FTDICode, no image-in-flow, and only
    ''' the bypass valve output configured.
    ''' </summary>
    Public Function Privonia() As SolraVikSetting
        'initialize a default setting
        Privonia = Defaults(ElectronicType.Ruud)

        'change the default to match this machine
        With Privonia
            .name = "Privonia"
            .SerialNumber = Privonia_SerNr
            .HardwareNr = Privonia_HardwareNr
            .triggerlevelOffset = -6.103687151
            .triggerlevelConstant = 1.077131121
            .SampleCorespeed = 2.2

            .channels = New channel() _
                        {New channel("Trigger1", &H0, Color.Gray, False, False),
                         New channel("FWS L", &H82, Color.Black, True, False),
                         New channel("FWS R", &H84, Color.Black, True, False),
                         New channel("SWS", &H86, Color.Blue, True, &H2, &H0, 110),
                         New channel("FL Yellow", &H88, Color.Yellow, True, &H8, &H0, 120),
                         New channel("FL Orange", &H8A, Color.Orange, True, &H3, &H0, 110),
                         New channel("FL Red", &H8C, Color.Red, True, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            'special configurations (do not likely change between different machines of a type or serial number
            .hasCurvature = True
            .hasVref = True


            'special configurations for Shallow SolraVik    
            .setHasPIC(True)
            .PIC = New PICSettings()
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.HallSensor = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.I2CSamplePump = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 68.6
            .PIC.FlowThroughPressureSensors = True
            .hasDCSamplePump = True
            .DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 7.0 / 100000)
            .PIC.CytoSelector = False
            .digitalOutputs.Item(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            .hasBypassPinchValve = True

            .isShallowSub = False
            .hasSubmode = False
            .hasWaterDetectionSensor = False
            ' With image-in-flow off, this function builds no IIFSettings and sets no DSP
            ' recognition fields, so both keep their Defaults values.
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = False

            'special configuration for IIF
            .hasImageAndFlow = False

            .LaserWarmingUpTime = 2 * 60

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2017, month:=2, day:=21))

        End With
    End Function

    ''' <summary>
    ''' This builds PRIRIRA, a Ruud machine with a two-port multi-sampler and a water sensor, and
    ''' without image-in-flow.
    ''' </summary>
    Public Function PRIRIRA() As SolraVikSetting
        'initialize a default setting
        PRIRIRA = Defaults(ElectronicType.Ruud)

        'change the default to match this machine
        With PRIRIRA
            .name = "PRIRIRA"
            .SerialNumber = PRIRIRA_SerNr
            .HardwareNr = PRIRIRA_HardwareNr
            .triggerlevelOffset = -3.795111732
            .triggerlevelConstant = 1.059511995
            .SampleCorespeed = 2.2

            .channels = New channel() _
                        {New channel("Trigger1", &H0, Color.Gray, False, False),
                         New channel("FWS L", &H82, Color.Black, True, False),
                         New channel("FWS R", &H84, Color.Black, True, False),
                         New channel("SWS", &H86, Color.Blue, True, &H2, &H0, 110),
                         New channel("FL Yellow", &H88, Color.Yellow, True, &H8, &H0, 120),
                         New channel("FL Orange", &H8A, Color.Orange, True, &H3, &H0, 110),
                         New channel("FL Red", &H8C, Color.Red, True, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            'special configurations (do not likely change between different machines of a type or serial number
            .hasCurvature = True
            .hasVref = True


            'special configurations for Shallow SolraVik    
            .setHasPIC(True)
            .PIC = New PICSettings()
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.HallSensor = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.I2CSamplePump = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 70.2
            .PIC.FlowThroughPressureSensors = True
            .hasDCSamplePump = True
            .DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 7.0 / 100000)

            ' List position and PortNumber differ: element 0 is port 1 ("5 Meter") and element 1
            ' is port 0 ("10 Meter"). For each port the flush length is shorter than the flush
            ' duration: 50 of 60 seconds and 90 of 150 seconds.
            .MultiSampler = New NewMultiSamplerSettings(
                portCount:=2,
                selectedPort:=0,
                isUpwardsLooking:=True,
                internalPortInfo:=New List(Of InternalMultiSamplerSettingsPortInfo)(New InternalMultiSamplerSettingsPortInfo() _
                                                                                    {
                                                                                        New InternalMultiSamplerSettingsPortInfo(
                                                                                            PortNumber:=1,
                                                                                            PortDesciption:="5 Meter",
                                                                                            defaultFlushDuration:=TimeSpan.FromSeconds(60),
                                                                                            defaultFlushLength:=TimeSpan.FromSeconds(50)
                                                                                        ),
                                                                                        New InternalMultiSamplerSettingsPortInfo(
                                                                                            PortNumber:=0,
                                                                                            PortDesciption:="10 Meter",
                                                                                            defaultFlushDuration:=TimeSpan.FromSeconds(150),
                                                                                            defaultFlushLength:=TimeSpan.FromSeconds(90)
                                                                                        )
                                                                                    })
                                        )

            .digitalOutputs.Item(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            ' The multi-sampler uses slots 2 and 3. PRIRIRA configures nothing on slots 5 and 6,
            ' so the DSP reset and setup outputs stay as Defaults left them.
            .digitalOutputs.Item(2).Configure("Port 1 MultiSampler", False, digitalOutput.DI_Type.Port1MultiSampler)
            .digitalOutputs.Item(3).Configure("Port 2 MultiSampler", False, digitalOutput.DI_Type.Port2MultiSampler)
            ' Only PRIRIRA sets FlushTime. The other machines keep the default.
            .FlushTime = 80
            .hasBypassPinchValve = True


            .PIC.CytoSelector = False

            .isShallowSub = False
            .hasSubmode = False
            .hasWaterDetectionSensor = True
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = True

            'special configuration for IIF
            .hasImageAndFlow = False

            .LaserWarmingUpTime = 2 * 60

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2017, month:=9, day:=7))

        End With
    End Function

    ''' <summary>
    ''' This builds TALMEVEL, the ten-channel Ruud layout with green fluorescence. Its preset column
    ''' order differs from the other machines.
    ''' </summary>
    Public Function TALMEVEL() As SolraVikSetting
        'initialize a default setting
        TALMEVEL = Defaults(ElectronicType.Ruud)

        'change the default to match this machine
        With TALMEVEL
            .name = "TALMEVEL"
            .SerialNumber = TALMEVEL_SerNr
            .HardwareNr = TALMEVEL_HardwareNr
            .triggerlevelOffset = -2.635223464
            .triggerlevelConstant = 1.055788695
            .DSPRS232FTDICode = "FTYQ969H"
            .SampleCorespeed = 2.2

            ' This machine has ten entries. Index 3 is still "SWS". "DSP" and "Trigger2" carry
            ' address &H0 like Trigger1, and "FL Green" is last, at index 9. The fifth arguments
            ' differ from the other Ruud machines (SWS &H4, Yellow &H3, Orange &H8, Green &H2), so
            ' do not copy this list from a neighbour. As everywhere in this file, the entry with
            ' &H8 is the one with 120.
            .channels = New channel() _
                        {New channel("Trigger1", &H0, Color.Gray, False, False),
                         New channel("FWS L", &H82, Color.Black, True, False),
                         New channel("FWS R", &H84, Color.Black, True, False),
                         New channel("SWS", &H86, Color.Blue, True, &H4, &H0, 110),
                         New channel("FL Yellow", &H88, Color.Yellow, True, &H3, &H0, 110),
                         New channel("FL Orange", &H8A, Color.Orange, True, &H8, &H0, 120),
                         New channel("FL Red", &H8C, Color.Red, True, &H1, &H0, 110),
                         New channel("DSP", &H0, Color.Gray, False, False),
                         New channel("Trigger2", &H0, Color.Gray, False, False),
                         New channel("FL Green", &H92, Color.Green, True, &H2, &H0, 110)}

            ' Each array holds eight values matched by position. Here the 55/60/65 column sits at
            ' position 3, while the other machines have it at position 1.
            .CytoUSBSettings.setPMTLevelPresets({75, 75, 75, 55, 75, 75, 75, 80},
                                                {85, 85, 85, 60, 85, 85, 85, 90},
                                                {95, 95, 95, 65, 95, 95, 95, 100})

            'special configurations (do not likely change between different machines of a type or serial number
            .hasCurvature = True
            .hasVref = True


            'special configurations for Shallow SolraVik    
            .setHasPIC(True)
            .PIC = New PICSettings()
            .PIC.ConcentrationCounter = True
            .EnableHardwareConcentration = False
            .PIC.HallSensor = True
            .PIC.I2C = True
            .PIC.I2CAbsPressure = True
            .PIC.I2CDiffPressure = True
            .PIC.I2CPMTLevelControl = True
            .PIC.I2CSheathPump = True
            .PIC.I2CTemp_Sheath = True
            .PIC.I2CTemp_PMT = True
            .PIC.I2CTemp_Laser = True
            .PIC.I2CTemp_System = True
            .PIC.I2CSamplePump = True
            .PIC.I2CFTDIPowerSwitch = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 70.6
            .PIC.FlowThroughPressureSensors = True
            .hasDCSamplePump = True
            .DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 7.0 / 100000)
            .PIC.CytoSelector = False
            .digitalOutputs.Item(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            .digitalOutputs.Item(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            .digitalOutputs.Item(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
            .hasBypassPinchValve = True


            .isShallowSub = False
            .hasSubmode = False
            .hasWaterDetectionSensor = False
            .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            .PIC.WaterSensor = False


            'special configuration for IIF
            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(.channels(3), 8.53, 0, 15.7, 170496, -1)
            ' The positional arguments above mean channel index 3 ("SWS"), laser energy 8.53,
            ' particle sizes 0 to 15.7, time base 170496 and MaxTriggers -1.
            .iif.minimumRequiredDSPVersion = "20110223"
            .DSPRecognizeString = "USB Serial Port (COM"
            .DSPUseFTDICodeForRecognition = True
            .iif.RS232Handshaking = Ports.Handshake.RequestToSend
            .iif.CamPowerThroughUSB = True

            .LaserWarmingUpTime = 2 * 60

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2017, month:=11, day:=13))

        End With
    End Function

    ''' <summary>
    ''' This builds GalteTra, the first V10-based setting here. It sets far fewer members than the
    ''' Ruud functions: trigger level, SampleCorespeed, curvature, Vref, digital outputs and DSP
    ''' recognition all keep the values Defaults supplies.
    ''' </summary>
    Public Function GalteTra() As SolraVikSetting
        'initialize a default setting
        GalteTra = Defaults(ElectronicType.V10)

        'change the default to match this machine
        With GalteTra
            .name = "GalteTra"
            .SerialNumber = GalteTra_SerNr
            .HardwareNr = GalteTra_HardwareNr

            ' The V10 channel constructor takes no address, and this list has no Trigger1 entry,
            ' so every index shifts down by one. Index 3 is "FL Green" here, not "SWS" as on the
            ' Ruud machines, and that is the channel the IIF settings below receive.
            .channels = New channel() _
                        {New channel("FWS L", Color.Black),
                         New channel("FWS R", Color.Black),
                         New channel("SWS", Color.Blue, &H2, &H0, 110),
                         New channel("FL Green", Color.Green, &H6, &H0, 110),
                         New channel("FL Yellow", Color.Yellow, &H3, &H0, 110),
                         New channel("FL Orange", Color.Orange, &H8, &H0, 120),
                         New channel("FL Red", Color.Red, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            .hasExternalBatterie = False

            ' V10 functions neither call setHasPIC nor replace PIC. These assignments therefore
            ' change the PIC object that Defaults(ElectronicType.V10) supplied, and that object
            ' must already exist.
            .PIC.PICIIF = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 66.7

            .PIC.CytoSelector = False

            'special configuration for IIF
            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(channel:=.channels(3), laserEnergy:=10.0F, minumumParticleSize:=0, maximumParticleSize:=15.7F, timeBaseAndCycle:=170496, MaxTriggers:=9)

            .LaserWarmingUpTime = 2 * 60

            ' Only the spare power sensor is disabled here. CALVOLIX and MELROVIA also disable the
            ' laser 2 power sensor.
            .CytoUSBSettings.DisableSparePowerSensor = True

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2018, month:=1, day:=23))

        End With
    End Function

    ''' <summary>
    ''' This builds CALVOLIX, a V10 machine with an external battery, external pressure and submode
    ''' enabled. Its IIF channel is "FL Yellow".
    ''' </summary>
    Public Function CALVOLIX() As SolraVikSetting
        'initialize a default setting
        CALVOLIX = Defaults(ElectronicType.V10)

        'change the default to match this machine
        With CALVOLIX
            .name = "CALVOLIX"
            .SerialNumber = CALVOLIX_SerNr
            .HardwareNr = CALVOLIX_HardwareNr

            ' Without a Trigger1 entry, index 3 in this list is "FL Yellow", and that channel is
            ' what .channels(3) passes to IIFSettings below.
            .channels = New channel() _
                        {New channel("FWS L", Color.Black),
                         New channel("FWS R", Color.Black),
                         New channel("SWS", Color.Blue, &H2, &H0, 110),
                         New channel("FL Yellow", Color.Yellow, &H8, &H0, 120),
                         New channel("FL Orange", Color.Orange, &H3, &H0, 110),
                         New channel("FL Red", Color.Red, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            .PIC.PICIIF = True
            .PIC.DefaultSheathSpeed = 67.5

            .PIC.I2CExtPressure = True
            .hasExternalBatterie = True

            ' This mode is set on the PIC object that Defaults supplied, together with
            ' hasExternalBatterie above, as on VelrolorII.
            .PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_ExternalSupply

            .hasSubmode = True
            'special configuration for IIF
            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(channel:=.channels(3), laserEnergy:=8.53F, minumumParticleSize:=0, maximumParticleSize:=15.7F, timeBaseAndCycle:=170496, MaxTriggers:=9)


            .LaserWarmingUpTime = 2 * 60

            .CytoUSBSettings.DisableLaser2PowerSensor = True
            .CytoUSBSettings.DisableSparePowerSensor = True

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2018, month:=1, day:=15))

        End With
    End Function


    ''' <summary>
    ''' This builds MELROVIA, a V10 machine with laser energy 7.2, a maximum particle size of 14.5
    ''' and MaxTriggers 14.
    ''' </summary>
    Public Function MELROVIA() As SolraVikSetting
        'initialize a default setting
        MELROVIA = Defaults(ElectronicType.V10)

        'change the default to match this machine
        With MELROVIA
            .name = "MELROVIA"
            .SerialNumber = MELROVIA_SerNr
            .HardwareNr = MELROVIA_HardwareNr

            ' As on CALVOLIX, index 3 here is "FL Yellow", and it becomes the IIF channel.
            .channels = New channel() _
                        {New channel("FWS L", Color.Black),
                         New channel("FWS R", Color.Black),
                         New channel("SWS", Color.Blue, &H2, &H0, 110),
                         New channel("FL Yellow", Color.Yellow, &H8, &H0, 120),
                         New channel("FL Orange", Color.Orange, &H3, &H0, 110),
                         New channel("FL Red", Color.Red, &H1, &H0, 110)}

            .CytoUSBSettings.setPMTLevelPresets({75, 55, 75, 75, 75, 75, 75, 80},
                                                {85, 60, 85, 85, 85, 85, 85, 90},
                                                {95, 65, 95, 95, 95, 95, 95, 100})

            .hasExternalBatterie = False

            .PIC.PICIIF = True
            .PIC.I2CExtPressure = False
            .PIC.DefaultSheathSpeed = 70.6

            .PIC.CytoSelector = False

            'special configuration for IIF
            .hasImageAndFlow = True

            'Write the IIFsettings into the FPGA configuration
            .iif = New IIFSettings(channel:=.channels(3), laserEnergy:=7.2F, minumumParticleSize:=0, maximumParticleSize:=14.5F, timeBaseAndCycle:=170496, MaxTriggers:=14)

            .LaserWarmingUpTime = 2 * 60

            .CytoUSBSettings.DisableSparePowerSensor = True
            .CytoUSBSettings.DisableLaser2PowerSensor = True

            'Set the date that only the settings above this line define a specific IMT definition. (used for serializing and change tracking)
            .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(year:=2018, month:=6, day:=12))

        End With
    End Function

#End Region


End Module
End Namespace
