' Builds one fixed settings preset per instrument. Every public function here starts from
' Defaults(ElectronicType.Ruud), overwrites the name, the channel table, the PIC options, the
' pumps, the digital outputs, the DSP and IIF link and the release stamp, and returns that same
' object. The functions share no state; they share only the Public Const serial and hardware
' numbers. Inside each function, order matters: the channels array must be filled before anything
' indexes it (DualFocus, IIFSettings), and a new PICSettings must be assigned before its flags are
' set.
Imports System.Drawing

Namespace CytoSettings
Partial Public Module Machines

#Region "Melravan_Ralsaren_Always_interesting"

#Region "Melravan Cuidad Real #40"
    ''' <summary>
    ''' Cuidad Real preset. It has six channels (one trigger and five detectors), its own new PIC
    ''' with I2C sensors, a DC sample pump, a hidden bypass pinch valve on output 0, and two
    ''' high/low switches on outputs 1 and 2. The result is whatever Defaults returned, changed in
    ''' place.
    ''' </summary>
    Public Function Melravan_Cuidad_Real() As SolraVikSetting
        Dim tmp As SolraVikSetting

        tmp = Defaults(ElectronicType.Ruud)
        tmp.name = "Melravan Cuidad Real"
        ' ReDim without Preserve gives indices 0 to 5, six empty slots. Each slot is filled on the
        ' following lines before anything reads it.
        ReDim tmp.channels(5)
        tmp.channels(0) = New channel("Trigger1", 0, System.Drawing.Color.Gray, False, False)
        tmp.channels(1) = New channel("FWS", &H82, Color.Black, True, False)
        ' Channels 2 to 5 use the six-argument channel overload, while channels 0 and 1 use the
        ' five-argument one. Keep each channel on the overload it already uses when editing.
        tmp.channels(2) = New channel("SWS", &H84, Color.Blue, True, 1, True)
        tmp.channels(3) = New channel("FL Yellow", &H86, Color.Yellow, True, 2, True)
        tmp.channels(4) = New channel("FL Orange", &H88, Color.Orange, True, 2, True)
        tmp.channels(5) = New channel("FL Red", &H8A, Color.Red, True, 2, True)
        tmp.hasCurvature = False 'Cuidad Real has No curves for the Forward.

        'New options:
        tmp.SerialNumber = Melravan_Cuidad_Real_SerNr
        tmp.HardwareNr = Melravan_Cuidad_Real_HardwareNr
        ' setHasPic runs before the new PICSettings is assigned, so any PIC it prepares is
        ' replaced. The PIC flags set after the assignment land on the new object; setting them
        ' earlier would put them on the discarded one.
        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings 'A new PIC is needed (for the I2C Power Switch), which isn't programmed into the old PIC
        tmp.PIC.ConcentrationCounter = True
        ' The PIC concentration counter is switched on, but the setting-level
        ' EnableHardwareConcentration is switched off. These are separate fields, and every preset
        ' here that makes its own PICSettings sets both of them this way.
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True

        tmp.hasDCSamplePump = True
        ' Every preset here that has a DC sample pump builds it with these same three arguments.
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        ' Output 0 is edited in place, so the digitalOutputs array from Defaults must already hold
        ' an element at index 0. The hasBypassPinchValve flag set below is the setting-level
        ' switch that goes with it.
        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False

        tmp.hasBypassPinchValve = True

        ' Outputs 1 and 2 are replaced with new objects rather than edited. Their Points share x =
        ' 321 and differ by 16 in y (10 and 26), so the two entries sit one above the other.
        tmp.digitalOutputs(1) = New digitalOutput("SWS low", True, New Point(321, 10), digitalOutput.DI_Type.ChannelHighLow)
        tmp.digitalOutputs(2) = New digitalOutput("Fluorescence low", True, New Point(321, 26), digitalOutput.DI_Type.ChannelHighLow)

        tmp.hasVref = True
        tmp.LaserWarmingUpTime = 70

        ' Each preset wraps its own fixed release date in VersionTrackableClass.
        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New Date(2012, 1, 20))

        Return tmp
    End Function
#End Region

#Region "Melravan Ralsaren"
    ''' <summary>
    ''' Same as Cuidad Real except for four things: dual laser distance with DualFocus on the red
    ''' channel, the I2C FTDI power switch flag, a warming time of 75 instead of 70, and its own
    ''' release stamp.
    ''' </summary>
    Public Function Melravan_Ralsaren() As SolraVikSetting
        Dim tmp As SolraVikSetting = Defaults(ElectronicType.Ruud)
        tmp.name = "Melravan Ralsaren"
        ReDim tmp.channels(5)

        tmp.channels(0) = New channel("Trigger1", 0, System.Drawing.Color.Gray, False, False)
        tmp.channels(1) = New channel("FWS", &H82, Color.Black, True, False)
        tmp.channels(2) = New channel("SWS", &H84, Color.Blue, True, 1, True)
        tmp.channels(3) = New channel("FL Yellow", &H86, Color.Yellow, True, 2, True)
        tmp.channels(4) = New channel("FL Orange", &H88, Color.Orange, True, 2, True)
        tmp.channels(5) = New channel("FL Red", &H8A, Color.Red, True, 2, True)
        tmp.hasCurvature = False  'Ralsaren has No curves for the Forward.

        tmp.hasDualLaserDistance = True
        ' This must come after channels(5) is assigned. Before that point the slot is empty, and a
        ' DualFocus value set earlier would fail or be overwritten by the new channel.
        tmp.channels(5).DualFocus = True

        'New options:
        tmp.SerialNumber = Melravan_Ralsaren_SerNr
        tmp.HardwareNr = Melravan_Ralsaren_HardwareNr
        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings 'A new PIC is needed (for the I2C Power Switch), which isn't programmed into the old PIC
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        ' Of the two Melravan presets, only this one enables the FTDI power switch on the PIC.
        tmp.PIC.I2CFTDIPowerSwitch = True

        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        tmp.digitalOutputs(1) = New digitalOutput("SWS low", True, New Point(321, 10), digitalOutput.DI_Type.ChannelHighLow)
        tmp.digitalOutputs(2) = New digitalOutput("Fluorescence low", True, New Point(321, 26), digitalOutput.DI_Type.ChannelHighLow)

        tmp.hasVref = True
        tmp.LaserWarmingUpTime = 75

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New Date(2015, 4, 30))

        Return tmp
    End Function
#End Region

#End Region

#Region "Selratro"
    ''' <summary>
    ''' Selratro preset. It has twelve channels, including a second trigger and a DSP slot,
    ''' curvature enabled, and the image-and-flow option. The DSP is found by its FTDI code, and an
    ''' IIFSettings is tied to the "SWS HS" channel.
    ''' </summary>
    Public Function Selratro() As SolraVikSetting
        Dim tmp As SolraVikSetting = Defaults(ElectronicType.Ruud)
        tmp.name = "Selratro"

        tmp.SampleCorespeed = 2.2
        tmp.hasSubmode = False
        tmp.HasExternalTrigger = False
        ' The feedback LED number 6 is stored even though HasExternalTrigger is False.
        tmp.ExternalTriggerFeedbackLed = 6

        ' Indices 0 to 11 give twelve channel slots, and each one is assigned below.
        ReDim tmp.channels(11)

        tmp.channels(0) = New channel("Trigger1", 0, System.Drawing.Color.Gray, False, False)
        tmp.channels(1) = New channel("FWS L", &H82, Color.Black, True, False)
        tmp.channels(2) = New channel("FWS R", &H84, Color.Black, True, False)
        ' The four HS channels take codes &H86 to &H8C. DSP and Trigger2 carry code 0 and are
        ' disabled, like Trigger1. The plain SWS, Yellow and Red channels then continue at &H92,
        ' &H94 and &H96.
        tmp.channels(3) = New channel("SWS HS", &H86, Color.Blue, True, True)
        tmp.channels(4) = New channel("FL Yellow HS", &H88, Color.Yellow, True, True)
        tmp.channels(5) = New channel("FL Orange HS", &H8A, Color.Orange, True, True)
        tmp.channels(6) = New channel("FL Red HS", &H8C, Color.Red, True, True)
        tmp.channels(7) = New channel("DSP", 0, Color.Gray, False, False)
        tmp.channels(8) = New channel("Trigger2", 0, Color.Gray, False, False)
        tmp.channels(9) = New channel("SWS", &H92, Color.Blue, True, False)
        tmp.channels(10) = New channel("FL Yellow", &H94, Color.Yellow, True, False)
        tmp.channels(11) = New channel("FL Red", &H96, Color.Red, True, False)

        tmp.hasCurvature = True

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True


        ' Here DSP setup is output 5 and DSP reset is output 6. Javier, IxraNex, GeorgeDefault
        ' and ALVELIN use the reverse, so set slot numbers per machine rather than copying them
        ' between presets.
        tmp.digitalOutputs(5).name = "DSP setup"
        ' Outputs 5 and 6 must already exist in the array from Defaults, because only their name
        ' and type are changed here.
        tmp.digitalOutputs(5).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPSetup
        tmp.digitalOutputs(6).name = "DSP reset"
        tmp.digitalOutputs(6).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPReset

        tmp.SerialNumber = Selratro_SerNr
        tmp.HardwareNr = Selratro_HardwareNr
        ' Two extra hardware numbers are kept next to HardwareNr.
        tmp.OldHardwareNrs = {"FTCTT6S9", "FTEIAURX"}
        tmp.hasWaterDetectionSensor = False
        tmp.hasPressureSensor = False
        tmp.hasExternalBatterie = False
        tmp.hasExternalSupply = True

        tmp.hasImageAndFlow = True

        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings 'A new PIC is needed (for the I2C Power Switch), which isn't programmed into the old PIC
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True

        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        tmp.hasVref = True
        ' Selratro is the only preset here that sets Vref_V; the others keep the value from
        ' Defaults.
        tmp.Vref_V = 2.481

        ' The offset and the constant form a pair that is fitted per unit. Compare IxraNex, which
        ' uses -4.6 and 1.069.
        tmp.triggerlevelOffset = -6.576005587
        tmp.triggerlevelConstant = 0.999999627
        ' The IIF settings receive channels(3), which here is "SWS HS" and not a plain SWS
        ' channel, so the channel table must be built first. Changing the index changes which
        ' channel the IIF is tied to.
        tmp.iif = New SolraVik.CytoSettings.IIFSettings(tmp.channels(3), 10.1, 0, 15.7, 170496, -1)
        tmp.iif.minimumRequiredDSPVersion = "20110223"
        ' The DSP is matched by this port-name text, and because DSPUseFTDICodeForRecognition is
        ' True, also by the FTDI code. Each DSP preset here has its own code.
        tmp.DSPRecognizeString = "USB Serial Port (COM"
        tmp.DSPRS232FTDICode = "FTE4I389"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
        tmp.LaserWarmingUpTime = 120

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New Date(2019, 1, 25))

        Return tmp
    End Function
#End Region

#Region "Leon"
    ''' <summary>
    ''' Leon keeps its numbers as public constants in this module and copies them into HardwareNr
    ''' and SerialNumber.
    ''' </summary>
    Public Const Leon_SerNr = "CS-2010-29"
    Public Const Leon_HardwareNr = "FTSF9T4G"
    ''' <summary>
    ''' Leon is the most minimal preset. It has five channels, all on the five-argument overload, no
    ''' PIC, no DC pump and no changes to the digital outputs, so all of those keep their Defaults
    ''' values.
    ''' </summary>
    Public Function Leon() As SolraVik.CytoSettings.SolraVikSetting
        Dim tmp As SolraVik.CytoSettings.SolraVikSetting
        tmp = SolraVik.CytoSettings.Defaults(ElectronicType.Ruud)
        tmp.name = "Leon"
        tmp.HardwareNr = Leon_HardwareNr
        tmp.SerialNumber = Leon_SerNr
        tmp.SampleCorespeed = 2.2
        ReDim tmp.channels(4)

        tmp.channels(0) = New SolraVik.CytoSettings.channel("Trigger1", 0, System.Drawing.Color.Gray, False, False)
        tmp.channels(1) = New SolraVik.CytoSettings.channel("FWS", &H82, Color.Black, True, False)
        tmp.channels(2) = New SolraVik.CytoSettings.channel("SWS", &H84, Color.Blue, True, False)
        tmp.channels(3) = New SolraVik.CytoSettings.channel("FL Yellow", &H86, Color.Yellow, True, False)
        tmp.channels(4) = New SolraVik.CytoSettings.channel("FL Red", &H88, Color.Red, True, False)

        ' Only Leon and Lotty set sampleSpeedRatio here, and both use 0.00793.
        tmp.sampleSpeedRatio = 0.00793  'working range reflux (9-10 uL/sec) (gravity assisted)
        ' The offset is set to 0 explicitly, while triggerlevelConstant keeps whatever value
        ' Defaults gives it.
        tmp.triggerlevelOffset = 0
        tmp.hasWaterDetectionSensor = False
        tmp.hasExternalSupply = True

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(#3/18/2010#)

        Return tmp
    End Function
#End Region

#Region "Lotty"
    Public Const Lotty_SerNr = "CS-2002-06"
    Public Const Lotty_HardwareNr = "FTDDKF0G"
    ''' <summary>
    ''' Lotty is the only preset here with submodes. It has a PIC turn-on timer and an
    ''' internal-battery supply mode, and its fluorescence channels are in a different order.
    ''' </summary>
    Public Function Lotty() As SolraVik.CytoSettings.SolraVikSetting
        Dim tmp As SolraVik.CytoSettings.SolraVikSetting
        tmp = SolraVik.CytoSettings.Defaults(ElectronicType.Ruud)
        tmp.name = "Lotty"
        tmp.HardwareNr = Lotty_HardwareNr

        tmp.SerialNumber = Lotty_SerNr

        tmp.SampleCorespeed = 2.2
        ReDim tmp.channels(5)

        tmp.channels(0) = New SolraVik.CytoSettings.channel("Trigger1", 0, System.Drawing.Color.Gray, False, False)
        tmp.channels(1) = New SolraVik.CytoSettings.channel("FWS", &H82, Color.Black, True, False)

        tmp.channels(2) = New SolraVik.CytoSettings.channel("SWS", &H84, Color.Blue, True, False)
        ' The fluorescence codes are reversed compared with the Melravan presets. Here Red is at
        ' &H86, Orange at &H88 and Yellow at &H8A; there Yellow is at &H86 and Red at &H8A.
        tmp.channels(3) = New SolraVik.CytoSettings.channel("FL Red", &H86, Color.Red, True, False)
        tmp.channels(4) = New SolraVik.CytoSettings.channel("FL Orange", &H88, Color.Orange, True, False)
        tmp.channels(5) = New SolraVik.CytoSettings.channel("FL Yellow", &H8A, Color.Yellow, True, False)

        tmp.sampleSpeedRatio = 0.00793  'working range reflux (9-10 uL/sec) (gravity assisted)
        ' Only the constant is set here, so triggerlevelOffset keeps its Defaults value, the
        ' opposite of Leon.
        tmp.triggerlevelConstant = 1.14 'stabilize value at about 4 bars inline pressure (vs easy flow pump)
        tmp.hasWaterDetectionSensor = False
        tmp.hasExternalSupply = False

        ' hasSubmode, the two state times (120 and 60) and EnableSubmode are set together.
        ' Selratro, Javier and IxraNex set hasSubmode to False instead.
        tmp.hasSubmode = True
        tmp.State1SubModeTime = 120
        tmp.State2SubModeTime = 60
        tmp.EnableSubmode = True

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(#1/3/2012#)

        ' No new PICSettings is assigned here. TurnOnTimer and ExternalSupplyPower are written
        ' onto the PIC object that exists after setHasPic, and any other flags on that object stay
        ' as they are.
        tmp.setHasPic(True)
        tmp.PIC.TurnOnTimer = True
        ' This mode matches hasExternalSupply = False above; both record that there is no external
        ' supply.
        tmp.PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_noExternalSupply


        Return tmp
    End Function
#End Region

#Region "Javier"
    Public Const Javier_SerNr = "CS-2013-47"
    Public Const Javier_HardwareNr = "FTVR4WM6A"
    ''' <summary>
    ''' Javier preset. It has seven channels with left and right forward scatter, a full I2C PIC
    ''' with a CytoSelector, eight-entry PMT presets, a DSP on outputs 6 and 5, and an IIFSettings
    ''' tied to SWS.
    ''' </summary>
    Public Function Javier() As SolraVik.CytoSettings.SolraVikSetting
        Dim tmp As SolraVik.CytoSettings.SolraVikSetting
        tmp = SolraVik.CytoSettings.Defaults(ElectronicType.Ruud)

        tmp.name = "Javier"
        tmp.SerialNumber = Javier_SerNr
        tmp.HardwareNr = Javier_HardwareNr
        tmp.OffsetInternalTemperature = 0
        tmp.OffsetInternalVoltage = 0
        tmp.OffsetPressure = 0
        tmp.SampleCorespeed = 2.2
        ReDim tmp.channels(6)
        ' The array literal defines seven channels, indices 0 to 6. Channels 3 to 6 use the
        ' seven-argument overload, with a third value of 110, or 120 for Orange.
        tmp.channels = {
            New SolraVik.CytoSettings.channel("Trigger1", &H0, System.Drawing.Color.Gray, False, False),
            New SolraVik.CytoSettings.channel("FWS L", &H82, Color.Black, True, False),
            New SolraVik.CytoSettings.channel("FWS R", &H84, Color.Black, True, False),
            New SolraVik.CytoSettings.channel("SWS", &H86, Color.Blue, True, 3, 0, 110),
            New SolraVik.CytoSettings.channel("FL Yellow", &H88, Color.Yellow, True, 5, 0, 110),
            New SolraVik.CytoSettings.channel("FL Orange", &H8A, Color.Orange, True, 6, 0, 120),
            New SolraVik.CytoSettings.channel("FL Red", &H8C, Color.Red, True, 4, 0, 110)
            }

        tmp.hasCurvature = True
        ' Three positional preset arrays are passed, each with eight entries, where the other
        ' presets pass six. In every array the first two entries are 0.
        tmp.CytoUSBSettings.setPMTLevelPresets({0, 0, 55, 75, 75, 80, 0, 0},
                                               {0, 0, 60, 85, 85, 90, 0, 0},
                                               {0, 0, 65, 95, 95, 100, 0, 0})

        ' This offset and constant are a fitted pair for this unit.
        tmp.triggerlevelOffset = -3.97614525
        tmp.triggerlevelConstant = 1.062277

        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.FlowThroughPressureSensors = True
        tmp.PIC.HallSensor = True
        tmp.PIC.I2CPMTLevelControl = True
        tmp.PIC.I2CSheathPump = True
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2CTemp_PMT = True
        tmp.PIC.I2CTemp_Laser = True
        tmp.PIC.I2CTemp_System = True
        ' The default sheath speed is set per unit: 57.3 here, 65.9 for IxraNex, 60.4 for George
        ' and 74.1 for ALVELIN.
        tmp.PIC.DefaultSheathSpeed = 57.3
        tmp.PIC.I2CSamplePump = True
        tmp.PIC.I2CFTDIPowerSwitch = True
        tmp.PIC.I2CExtPressure = False

        'Javier DC pump is programmed
        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        'Cytoselector
        tmp.PIC.CytoSelector = True
        ' There are five trays. The fourth argument rises by 5 per tray, from 10 up to 30. The
        ' sixth argument is 50 for Tray 1 and 10 for the others.
        Dim trays() As CytoSelectorTray = {
            New CytoSelectorTray("Tray 1", 1, 0, 10, 5, 50),
            New CytoSelectorTray("Tray 2", 2, 0, 15, 5, 10),
            New CytoSelectorTray("Tray 3", 3, 0, 20, 5, 10),
            New CytoSelectorTray("Tray 4", 4, 0, 25, 5, 10),
            New CytoSelectorTray("Tray 5", 5, 0, 30, 5, 10)
            }
        ' The selector settings are built from the trays array, so the trays must be declared
        ' first. MotorPolarity is then set on this new object; setting it before the assignment
        ' would be lost.
        tmp.PIC.CytoSelectorSettings = New SolraVik.CytoSettings.PIC.CytoSelector_settings(trays)
        tmp.PIC.CytoSelectorSettings.MotorPolarity = SolraVik.CytoSettings.PIC.CytoSelector_settings.MotorPolarity_t.REVERSED

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        ' Output 6 is setup and output 5 is reset here, the reverse of Selratro.
        tmp.digitalOutputs(6).name = "DSP setup"
        ' Output 6 is DSP setup and output 5 is DSP reset, the same as in IxraNex, GeorgeDefault
        ' and ALVELIN.
        tmp.digitalOutputs(6).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPSetup
        tmp.digitalOutputs(5).name = "DSP reset"
        tmp.digitalOutputs(5).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPReset

        tmp.hasVref = True

        tmp.hasSubmode = False 'No newer machine does have submodes anymore

        tmp.hasWaterDetectionSensor = True

        ' This short IIFSettings constructor takes SWS (channels(3)) and the values 1.7, 0 and 10.
        ' Selratro uses 10.1, 0, 15.7 and ALVELIN uses 13.8, 4, 15.7. All three short calls pass
        ' 170496 and -1.
        tmp.iif = New IIFSettings(tmp.channels(3), 1.7, 0, 10, 170496, -1)
        tmp.iif.minimumRequiredDSPVersion = "20110223"
        tmp.DSPRecognizeString = "USB Serial Port (COM"
        tmp.DSPRS232FTDICode = "FTE4I384"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
        tmp.hasImageAndFlow = True
        tmp.LaserWarmingUpTime = 120

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(#9/13/2018#)

        Return tmp
    End Function
#End Region

#Region "IxraNex"
    Public Const IxraNex_SerNr = "CS-2013-61"
    Public Const IxraNex_HardwareNr = "FTVV43OBA"
    ''' <summary>
    ''' IxraNex has seven channels, a DSP recognised by FTDI code and an IIFSettings built with the
    ''' long constructor.
    ''' </summary>
    Public Function IxraNex() As SolraVik.CytoSettings.SolraVikSetting
        ' IxraNex edits the Defaults result in place, just like the presets above.
        Dim tmp As SolraVik.CytoSettings.SolraVikSetting = SolraVik.CytoSettings.Defaults(ElectronicType.Ruud)
        tmp.name = "IxraNex"
        tmp.SampleCorespeed = 2.2
        ReDim tmp.channels(6)
        tmp.channels(0) = New channel("Trigger1", &H0, Color.Gray, False, False)
        ' FWS R takes 0x82 and FWS L takes 0x84 here, swapped relative to Javier and Selratro.
        ' Keep this mapping per unit.
        tmp.channels(1) = New channel("FWS R", &H82, Color.Black, True, False)  'FS 23 Large, Enabled,
        ' In the channel comments, "FS 21 Small" is attached to FWS L and "FS 23 Large" to FWS R.
        tmp.channels(2) = New channel("FWS L", &H84, Color.Black, True, False)  'FS 21 Small, Enabled,
        tmp.channels(3) = New channel("SWS", &H86, Color.Blue, True, 3, 0, 110) 'SS31, quadratic, low
        tmp.channels(4) = New channel("FL Yellow", &H88, Color.Yellow, True, 4, 0, 110) 'FL21, quadratic, low
        tmp.channels(5) = New channel("FL Orange", &H8A, Color.Orange, True, 5, 0, 110) 'FL22, quadratic, low
        tmp.channels(6) = New channel("FL Red", &H8C, Color.Red, True, 6, 0, 110) 'FL23, quadratic, low
        tmp.hasCurvature = True
        tmp.SerialNumber = IxraNex_SerNr
        tmp.HardwareNr = IxraNex_HardwareNr
        ' These are the offset and constant fitted for this unit.
        tmp.triggerlevelOffset = -4.6
        tmp.triggerlevelConstant = 1.069
        tmp.OffsetInternalTemperature = 0
        tmp.OffsetInternalVoltage = 0

        'PIC components defined here
        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        tmp.PIC.I2CPMTLevelControl = True
        tmp.PIC.I2CSheathPump = True
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2CTemp_PMT = True
        tmp.PIC.I2CTemp_Laser = True
        tmp.PIC.I2CSamplePump = True
        tmp.PIC.I2CTemp_System = True
        tmp.PIC.I2CFTDIPowerSwitch = True
        ' Sheath speed for this unit.
        tmp.PIC.DefaultSheathSpeed = 65.9
        tmp.PIC.I2CExtPressure = False
        ' The PIC water sensor is off here, matching hasWaterDetectionSensor = False set further
        ' down.
        tmp.PIC.WaterSensor = False

        ' Each of the three arrays has six entries, while the channel table has seven.
        tmp.CytoUSBSettings.setPMTLevelPresets({0, 0, 50, 70, 70, 70},  'cytousb1
                                         {0, 0, 60, 85, 85, 85},  'cytousb2
                                         {0, 0, 70, 100, 100, 100})  'turbid

        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        tmp.digitalOutputs(6).name = "DSP setup"
        tmp.digitalOutputs(6).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPSetup
        tmp.digitalOutputs(5).name = "DSP reset"
        tmp.digitalOutputs(5).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPReset

        tmp.hasVref = True

        ' The long constructor takes channels(3) in its middle. Reordering the channel table would
        ' tie the IIF to a different channel.
        tmp.iif = New SolraVik.CytoSettings.IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, tmp.channels(3), True, 170496, 0.67, 460800)
        tmp.iif.minimumRequiredDSPVersion = "20110223" '(2011.2.23) ODDFLAGS 0x40, Event for IIF restoring, FFT, SWS count
        tmp.iif.CamPowerThroughUSB = True
        tmp.DSPRecognizeString = "USB Serial Port (COM"
        tmp.DSPRS232FTDICode = "FTE4I3LD"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
        tmp.hasImageAndFlow = True
        tmp.LaserWarmingUpTime = 100
        tmp.OffsetInternalTemperature = 0
        ' IxraNex is the only preset here that sets FlushTime.
        tmp.FlushTime = 50

        tmp.hasSubmode = False
        tmp.hasWaterDetectionSensor = False
        ' The connection type is stored as PICDirect even though water detection and the PIC water
        ' sensor are both switched off.
        tmp.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        tmp.hasPressureSensor = False

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(#2/18/2014#)


        Return tmp
    End Function
#End Region

#Region "--------------------------------------SEA MACHINES----------------------------------------"
#Region "George Node #38"
    ''' <summary>
    ''' George preset, named "George". Its serial and hardware numbers are literal strings, not
    ''' constants. It has the same channel layout as IxraNex, with 120 instead of 110 on SWS, Yellow
    ''' and Orange, and the longest warming time here.
    ''' </summary>
    Public Function GeorgeDefault() As SolraVik.CytoSettings.SolraVikSetting
        Dim tmp As SolraVik.CytoSettings.SolraVikSetting

        tmp = SolraVik.CytoSettings.Defaults(ElectronicType.Ruud)
        tmp.name = "George"
        tmp.SampleCorespeed = 2.2
        ReDim tmp.channels(6)
        tmp.channels(0) = New channel("Trigger1", &H0, Color.Gray, False, False)
        tmp.channels(1) = New channel("FWS R", &H82, Color.Black, True, False)  'FS 23 Large, Enabled,
        tmp.channels(2) = New channel("FWS L", &H84, Color.Black, True, False)  'FS 21 Small, Enabled,
        tmp.channels(3) = New channel("SWS", &H86, Color.Blue, True, 3, 0, 120) 'SS31, quadratic, low
        tmp.channels(4) = New channel("FL Yellow", &H88, Color.Yellow, True, 4, 0, 120) 'FL21, quadratic, low
        tmp.channels(5) = New channel("FL Orange", &H8A, Color.Orange, True, 5, 0, 120) 'FL22, quadratic, low
        tmp.channels(6) = New channel("FL Red", &H8C, Color.Red, True, 6, 0, 110) 'FL23, quadratic, low
        tmp.hasCurvature = True
        ' These are literal values, unlike the other presets, which take their numbers from
        ' constants.
        tmp.SerialNumber = "CS-1956-01"
        tmp.HardwareNr = "GEORGE"

        'PIC components defined here
        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        tmp.PIC.I2CPMTLevelControl = True
        tmp.PIC.I2CSheathPump = True
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2CTemp_PMT = True
        tmp.PIC.I2CTemp_Laser = True
        ' This PIC leaves I2CSamplePump, I2CTemp_System and I2CFTDIPowerSwitch unset, so they keep
        ' their PICSettings defaults. IxraNex and ALVELIN enable all three.
        tmp.PIC.DefaultSheathSpeed = 60.4

        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        ' Outputs 6 and 5 keep the same setup/reset mapping as IxraNex.
        tmp.digitalOutputs(6).name = "DSP setup"
        tmp.digitalOutputs(6).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPSetup
        tmp.digitalOutputs(5).name = "DSP reset"
        tmp.digitalOutputs(5).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPReset

        tmp.hasVref = True

        ' This is the same long IIFSettings call as in IxraNex, again with channels(3) as SWS.
        tmp.iif = New SolraVik.CytoSettings.IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, tmp.channels(3), True, 170496, 0.67, 460800)
        tmp.iif.minimumRequiredDSPVersion = "20110223" '(2011.2.23) ODDFLAGS 0x40, Event for IIF restoring, FFT, SWS count
        tmp.DSPRecognizeString = "USB Serial Port (COM"
        tmp.DSPRS232FTDICode = "FTFBXH0P"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
        tmp.hasImageAndFlow = True
        ' 230 is the largest LaserWarmingUpTime among these presets; the others range from 70 to
        ' 120.
        tmp.LaserWarmingUpTime = 230

        ' These are the per-unit PMT presets, six entries per array as in IxraNex.
        tmp.CytoUSBSettings.setPMTLevelPresets({0, 0, 70, 90, 90, 90},  'cytousb1
                                         {0, 0, 80, 105, 105, 100},  'cytousb2
                                         {0, 0, 86, 115, 115, 110})  'turbid

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(#7/3/2012#)

        Return tmp
    End Function
#End Region

#Region "ALVELIN #102"
    ''' <summary>
    ''' ALVELIN differs from GeorgeDefault in the 0x88 channel, the fitted trigger calibration, the
    ''' extra PIC flags, the sheath speed and the short IIFSettings constructor.
    ''' </summary>
    Public Function ALVELIN() As SolraVik.CytoSettings.SolraVikSetting
        ' The result is built the same way as GeorgeDefault: the Defaults object is changed in
        ' place.
        Dim tmp As SolraVik.CytoSettings.SolraVikSetting

        tmp = SolraVik.CytoSettings.Defaults(ElectronicType.Ruud)
        tmp.name = "ALVELIN"
        tmp.SampleCorespeed = 2.2
        ReDim tmp.channels(6)
        tmp.channels(0) = New channel("Trigger1", &H0, Color.Gray, False, False)
        tmp.channels(1) = New channel("FWS R", &H82, Color.Black, True, False)  'FS 23 Large, Enabled,
        tmp.channels(2) = New channel("FWS L", &H84, Color.Black, True, False)  'FS 21 Small, Enabled,
        tmp.channels(3) = New channel("SWS", &H86, Color.Blue, True, 3, 0, 120) 'SS31, quadratic, low
        ' The 0x88 channel is named "FL GreenYellow" and drawn in GreenYellow, where George uses
        ' FL Yellow.
        tmp.channels(4) = New channel("FL GreenYellow", &H88, Color.GreenYellow, True, 4, 0, 120) 'FL21, quadratic, low
        tmp.channels(5) = New channel("FL Orange", &H8A, Color.Orange, True, 5, 0, 120) 'FL22, quadratic, low
        tmp.channels(6) = New channel("FL Red", &H8C, Color.Red, True, 6, 0, 110) 'FL23, quadratic, low
        tmp.hasCurvature = True
        tmp.SerialNumber = ALVELIN_SerNr
        tmp.HardwareNr = ALVELIN_HardwareNr
        ' This offset and constant are a fitted pair for this unit, with finer precision than
        ' George, which keeps the Defaults values.
        tmp.triggerlevelOffset = -5.653743017
        tmp.triggerlevelConstant = 1.065563589

        'PIC components defined here
        tmp.setHasPic(True)
        tmp.PIC = New SolraVik.CytoSettings.PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        tmp.PIC.I2CPMTLevelControl = True
        tmp.PIC.I2CSheathPump = True
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2CTemp_PMT = True
        tmp.PIC.I2CTemp_Laser = True
        tmp.PIC.I2CSamplePump = True
        tmp.PIC.I2CTemp_System = True
        tmp.PIC.DefaultSheathSpeed = 74.1
        ' The FTDI power switch is enabled on the PIC, unlike George.
        tmp.PIC.I2CFTDIPowerSwitch = True


        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, #1/1/1990#, 0.00007) 'Bottleneck = 100um, so that is the Highest value!

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = SolraVik.CytoSettings.digitalOutput.DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        tmp.digitalOutputs(6).name = "DSP setup"
        tmp.digitalOutputs(6).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPSetup
        tmp.digitalOutputs(5).name = "DSP reset"
        tmp.digitalOutputs(5).type = SolraVik.CytoSettings.digitalOutput.DI_Type.DSPReset

        tmp.hasVref = True

        ' This is the short IIFSettings constructor tied to SWS (channels(3)). Its second and
        ' third values, 13.8 and 4, differ from Javier and Selratro.
        tmp.iif = New SolraVik.CytoSettings.IIFSettings(tmp.channels(3), 13.8, 4, 15.7, 170496, -1)
        tmp.iif.minimumRequiredDSPVersion = "20110223" 'Bugfix on 2011.2.23
        ' The camera power flag is set here and in IxraNex, but not in George, Javier or Selratro.
        tmp.iif.CamPowerThroughUSB = True
        tmp.DSPRecognizeString = "USB Serial Port (COM"
        tmp.DSPRS232FTDICode = "FTFBXGXH"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
        tmp.hasImageAndFlow = True
        tmp.LaserWarmingUpTime = 120

        tmp.hasWaterDetectionSensor = False
        ' These are the per-unit PMT presets, six entries per array; the values in each row differ
        ' from George and IxraNex.
        tmp.CytoUSBSettings.setPMTLevelPresets({0, 0, 60, 70, 70, 70},  'cytousb1
                                         {0, 0, 65, 85, 79, 93},  'cytousb2
                                         {0, 0, 85, 90, 90, 100})  'turbid

        tmp.machineConfigurationRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(#10/26/2017#)

        Return tmp
    End Function
#End Region

#End Region

End Module
End Namespace
