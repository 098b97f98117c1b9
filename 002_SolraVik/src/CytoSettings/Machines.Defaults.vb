' Builds the machine configuration presets. Defaults creates a new SolraVikSetting filled with
' baseline values. Each named preset function calls Defaults and then overwrites only the fields
' where its instrument differs, before returning the object. Because Defaults constructs a fresh
' object on every call, presets never share instances, and a caller may change the result freely.
' Order matters in two places: where a value is built from another (image settings take a channel
' from the freshly assigned channel array), and where a whole object such as the channels or PIC
' is replaced, which drops earlier edits to it.
Imports System.Xml.Serialization
Imports Solravik.Serializing
Imports solravik.USB
Imports System.Drawing
Imports SolraVik.VirtualSetting
Imports SolraVik.CytoSettings.digitalOutput
Imports SolraVik.View.TabCameraSetting.Max_fps_for_setting
Imports SolraVik.Calibration.SamplePump
Imports System.Linq
Imports System.IO.Ports
Imports System.Windows.Forms
Imports SolraVik.Serializing.Serializing

Namespace CytoSettings
Partial Public Module Machines
    ''' <summary>
    ''' Galdera writes these two constants into SerialNumber and HardwareNr, replacing the
    ''' placeholder identity that Defaults sets.
    ''' </summary>
    Public Const Galdera_SerNr As String = "CS-2008-24"
    Public Const Galdera_HardwareNr As String = "FTE1JRMZ"

    ''' <summary>
    ''' Returns a new setting filled with baseline values. fjElectronics only decides whether the
    ''' V10 block near the end is applied on top. Presets layer their overrides on the returned
    ''' object, so a default added here reaches every preset that does not overwrite it.
    ''' </summary>
    Function Defaults(ByVal fjElectronics As ElectronicType) As SolraVikSetting
        _log.Debug(System.Reflection.MethodBase.GetCurrentMethod().Name)
        Dim tmp As New SolraVikSetting

        tmp.name = "Defaults"
        tmp.LaserBeamWidth = 5 ' um
        tmp.SampleCorespeed = 2.2 'um/ms
        tmp.thresholdPCT = 0.5
        ' BuoyLifeTime 0 and MaximumBuoyLifeTime -1 further down form the baseline pair, and no
        ' preset in this module changes either of them.
        tmp.BuoyLifeTime = 0

        tmp.hasSubmode = False
        tmp.HasExternalTrigger = False
        tmp.ExternalTriggerIsPulse = False
        tmp.ExternalTriggerFeedbackLed = 6

        tmp.EnableLoggin = True
        tmp.EnableExternalLogging = False
        tmp.EnableClearLogBeforeMeasurement = True

        ' This stays True only for presets that leave the PIC counter off. Every block here that
        ' sets PIC.ConcentrationCounter also turns this back to False, while Galraren and Melravan
        ' keep it.
        tmp.EnableHardwareConcentration = True
        tmp.EnableAutoDeviceDetect = True
        tmp.EnableVoice = True
        tmp.EnableAutoPowerSave = True
        tmp.EnableAutoShutdownScheduleMode = True
        tmp.EnableBackFlushScheduleMode = False
        tmp.EnableStopPumps = True
        tmp.EnableCompressIIFImages = True
        tmp.EnableSaveUnmatchedIIFFoto = False
        tmp.EnableExternalTrigger = False
        tmp.EnableGVModule = False

        tmp.EnableIIFCamera = True
        tmp.EnableSubmode = False
        tmp.EnableExternalPump = False
        tmp.EnableContinuMode = False
        tmp.EnableCameraBackgroundCalibration = True
        tmp.EnableDetectorNoiseLevelDetection = True

        tmp.ExternalSheathMode = False
        ' Only ALTEREL sets hasExternalPump, and it also raises the overlap with the normal flush
        ' from 0 to 15 seconds. Every other preset keeps these values unused at their defaults.
        tmp.ExternalPumpTime = 120 'sec
        tmp.ExternalPumpTime_OverlapWithNormalFlush = 0 'sec
        ' Galdera and EvdeRix enable hasSubmode but keep these three phase times unchanged.
        tmp.State1SubModeTime = 15
        tmp.State2SubModeTime = 60
        tmp.State3SubModeTime = 50

        tmp.EnableWarmingUp = True
        tmp.EnableSeperateUSBProgram = False
        tmp.DisableResetDSP = False
        tmp.isSorter = False

        ' Several of these values are stored in fields whose names end in Text. Presets override
        ' only CheckIfEverythingIsOkTimerTextBox (Galraren, 20), LaserWarmingUpTime (Galdera 230,
        ' ALTEREL 180) and FlushTime, which both of those presets set back to the same 50.
        tmp.HWCIntervalText = 6000
        tmp.RealTimeDataViewTimerIntervalText = 500
        tmp.SeperateConcentrationText = 20
        tmp.AutoPowerSafeTime = 600
        tmp.CheckIfEverythingIsOkTimerTextBox = 3
        tmp.LaserWarmingUpTime = 50
        tmp.FlushTime = 50
        tmp.ManualBackflushTime = 120 ' 2 minutes
        tmp.BackFlushTimeMode = BackflushTimeModeType.Automatic

        'defaults:
        tmp.Vref_V = 2.5
        ' Created here, so presets can call methods on it directly, as EvdeRix does with
        ' setPMTLevelPresets, without allocating their own.
        tmp.CytoUSBSettings = New CytoUSBSettings.CytoUSBSettings()

        'background stuff
        ReDim tmp.channels(6)
        ' ReDim with upper bound 6 gives seven slots. Index 0 is a non-data trigger entry with
        ' number 0, and the six signal channels follow with numbers rising by 2 from 130 to 140.
        ' Presets that change the layout ReDim again without Preserve, which discards this whole
        ' array.
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS", 130, Color.Black, True)
        tmp.channels(2) = New channel("SWS", 132, Color.Blue, True)
        tmp.channels(3) = New channel("FL Yellow", 134, Color.Yellow, True)
        tmp.channels(4) = New channel("FL Orange", 136, Color.Orange, True)
        tmp.channels(5) = New channel("FL Red", 138, Color.Red, True)
        tmp.channels(6) = New channel("FL Green", 140, Color.Green, True)
        ' Eight outputs, indices 0 to 7, all unused. Their points sit at x 321 and step by 16 from
        ' y 10 to 122. Presets either replace an entry with a new digitalOutput, which resets
        ' every field, or edit name, type and Visible in place, which keeps the location set here.
        ReDim tmp.digitalOutputs(7)
        tmp.digitalOutputs(0) = New digitalOutput("Not used", False, New Point(321, 10), DI_Type.UnUsed)
        tmp.digitalOutputs(1) = New digitalOutput("Not used", False, New Point(321, 26), DI_Type.UnUsed)
        tmp.digitalOutputs(2) = New digitalOutput("Not used", False, New Point(321, 42), DI_Type.UnUsed)
        tmp.digitalOutputs(3) = New digitalOutput("Not used", False, New Point(321, 58), DI_Type.UnUsed)
        tmp.digitalOutputs(4) = New digitalOutput("Not used", False, New Point(321, 74), DI_Type.UnUsed)
        tmp.digitalOutputs(5) = New digitalOutput("Not used", False, New Point(321, 90), DI_Type.UnUsed)
        tmp.digitalOutputs(6) = New digitalOutput("Not used", False, New Point(321, 106), DI_Type.UnUsed)
        tmp.digitalOutputs(7) = New digitalOutput("Not used", False, New Point(321, 122), DI_Type.UnUsed)

        tmp.SerialNumber = "CS-0000-00" ' so no machine copyover/migration-settings will be applied
        tmp.HardwareNr = "Defaults"
        tmp.Softwareversion = 2
        tmp.EnableAutoDeviceDetect = True
        ' All capability flags start False except hasExternalSupply, so presets that set
        ' hasExternalSupply again change nothing. Each preset switches on only what its instrument
        ' has.
        tmp.hasSheetPumpAdjust = False
        tmp.hasCurvature = False
        tmp.hasWaterDetectionSensor = False
        tmp.hasPressureSensor = False
        tmp.hasExternalBatterie = False
        tmp.hasExternalSupply = True
        tmp.hasExternalPinchValve = False
        tmp.hasImageAndFlow = False
        tmp.hasGVModule = False

        tmp.hasExternalPump = False
        tmp.hasVref = False
        tmp.hasBypassPinchValve = False
        tmp.hasDCSamplePump = False
        tmp.hasDualLaserDistance = False
        tmp.hasSoftwareSubstractsLaserChannels = False


        ' Analog calibration baseline. ALTEREL is the only preset with a different ratio
        ' (0.007749) and a negative trigger offset (-4). Galraren and ALTEREL change only the
        ' constant, to 1.14 and 1.08.
        tmp.sampleSpeedRatio = 0.00793
        tmp.triggerlevelConstant = 1.0
        tmp.triggerlevelOffset = 0.0

        tmp.lowtabs = New LowerTabs(0)
        tmp.MaximumBuoyLifeTime = -1
        tmp.TabSettingsFilePath = ""
        'machine parts choice boxes, overview is created with this value
        tmp.setHasPic(False)
        ' PIC is never left Nothing by this function. Presets that enable the PIC assign yet
        ' another new PICSettings after calling setHasPic(True), so their flags start again from
        ' the PICSettings constructor.
        tmp.PIC = New PICSettings
        tmp.enableGPS = False
        ' GPS stays off in every preset here. comPortGPS holds a bare port number, 6, rather than
        ' a port name.
        tmp.comPortGPS = 6
        tmp.baudGPS = 9600


        tmp.FlushATime = 10
        tmp.FlushBTime = 0.4
        ' The later cleaning and filling times are derived from CleaningFromSource1. With 30,
        ' source 2 gets 30 × 6 = 180, source 3 gets 30 × (6 + 8) = 420 and the filling loop gets
        ' 30 / 2 = 15. The products are stored at this point, so a preset that later changes only
        ' CleaningFromSource1 leaves the derived fields at these values.
        tmp.CleaningFromSource1 = 30
        tmp.CleaningFromSource2 = tmp.CleaningFromSource1 * 6
        tmp.CleaningFromSource3 = tmp.CleaningFromSource1 * (6 + 8)
        tmp.FillingLoopTime = tmp.CleaningFromSource1 / 2
        tmp.SampleToInjectorTime = 45 'in seconds
        ' 45 × (2 / 10) = 9 seconds. The division yields a Double, because / in Visual Basic
        ' always does, so 2 / 10 is 0.2 and not 0.
        tmp.PressurizingTime = tmp.SampleToInjectorTime * (2 / 10) 'seconds

        ' Default DSP port detection uses the display-name text, with FTDI-code matching off. The
        ' image-and-flow presets switch to another text, set their own DSPRS232FTDICode and turn
        ' DSPUseFTDICodeForRecognition on.
        tmp.DSPRecognizeString = "Prolific USB-to-Serial Comm Port (COM"
        tmp.DSPRS232FTDICode = ""
        tmp.DSPUseFTDICodeForRecognition = False
        tmp.OffsetInternalTemperature = 0
        tmp.OffsetInternalVoltage = 0
        tmp.OffsetPressure = 0
        tmp.isShallowSub = False
        tmp.EnableShallowSubMode = False
        ' Written as 0.5 × 100, which gives 50.
        tmp.shallowIntPressureMin = 0.5 * 100

        ' Every preset in this module passes Garrinor, so none of them pass through this branch.
        ' PIC, pump and sensor options are added per preset instead.
        If fjElectronics = ElectronicType.V10 Then

            ' The V10 block first repeats the zero offsets and the core speed already set above,
            ' then switches the instrument to PIC-based sensing and pumping.
            tmp.OffsetInternalTemperature = 0
            tmp.OffsetInternalVoltage = 0
            tmp.OffsetPressure = 0
            tmp.SampleCorespeed = 2.2 'um/ms
            tmp.hasFJDataElectronics = True ' true from startup (hw add on DSP, but no option to select
            tmp.SensorLimits.IntRecharge = New SensorHealthLimits.SensorLimit(-1, 2500)
            tmp.triggerlevelOffset = 0
            ' Evaluates left to right: 5.0 / 8 = 0.625, then 0.625 / 5 = 0.125.
            tmp.triggerlevelConstant = 5.0 / 8 / 5 '5 because 1.0V in per 5 even channels trigger
            tmp.hasCurvature = True
            ' The PICSettings assigned right after this call replaces the one from above, so only
            ' the flags set below are added to the constructor defaults. The presets use the same
            ' sequence.
            tmp.setHasPic(True)
            tmp.PIC = New PICSettings
            tmp.PIC.ConcentrationCounter = True
            tmp.EnableHardwareConcentration = False
            tmp.PIC.I2CFTDIPowerSwitch = False


            'for all modes:
            tmp.PIC.I2C = True
            tmp.PIC.I2CFJDataElectronics = True
            tmp.PIC.Powerboard = True
            tmp.PIC.I2CAbsPressure = True
            tmp.PIC.I2CDiffPressure = True
            tmp.PIC.HallSensor = True

            'usefull (if present)
            tmp.PIC.I2CPMTLevelControl = True
            tmp.PIC.I2CSheathPump = True '    required for 24v power
            tmp.PIC.I2CTemp_Sheath = True
            tmp.PIC.I2CTemp_PMT = True
            tmp.PIC.I2CTemp_Laser = True
            tmp.PIC.I2CTemp_System = True
            tmp.PIC.I2CSamplePump = True    'effective when hasDCSamplePump = True

            tmp.PIC.FlowThroughPressureSensors = True

            tmp.hasDCSamplePump = True
            ' Every DCSamplePump built in this module gets the same two numbers, 0.1 and 0.00007;
            ' only the date argument varies.
            tmp.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            tmp.hasBypassPinchValve = True
            ' Configure sets name, visibility and type in one call, where the named presets assign
            ' name, type and Visible as separate fields.
            tmp.digitalOutputs(0).Configure("Bypass PinchValve", False, DI_Type.PinchValveBypass)

            tmp.PIC.TurnOnTimer = True
            tmp.PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal

            tmp.hasWaterDetectionSensor = True
            ' The water sensor is switched on through three settings: the capability flag, the
            ' PICDirect connection and the PIC's own WaterSensor flag. EvdeRix sets all three the
            ' same way.
            tmp.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            tmp.PIC.WaterSensor = True

        End If

        Return tmp
    End Function

    Function Galraren() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "Galraren"
        tmp.SampleCorespeed = 2.0 'um/ms

        ' Outputs 3 to 6 are replaced by new ChannelHighLow objects. In the channels below, the
        ' fifth argument (3 to 6) equals the index of the output named after that channel, and
        ' Melravan repeats this pairing.
        tmp.digitalOutputs(3) = New digitalOutput("SWS low", True, New Point(321, 10), DI_Type.ChannelHighLow)
        tmp.digitalOutputs(4) = New digitalOutput("FL Yellow + Green low", True, New Point(321, 26), DI_Type.ChannelHighLow)
        tmp.digitalOutputs(5) = New digitalOutput("FL Orange low", True, New Point(321, 42), DI_Type.ChannelHighLow)
        tmp.digitalOutputs(6) = New digitalOutput("FL Red low", True, New Point(321, 58), DI_Type.ChannelHighLow)
        ' Redimensioning without Preserve discards the seven default channels before FWS is split
        ' into left and right entries.
        ReDim tmp.channels(6)
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS L", 130, Color.Black, True)
        tmp.channels(2) = New channel("FWS R", 132, Color.Black, True)
        tmp.channels(3) = New channel("SWS", 134, Color.Blue, True, 3, True)
        tmp.channels(4) = New channel("FL Yellow", 136, Color.Yellow, True, 4, True)
        tmp.channels(5) = New channel("FL Orange", 138, Color.Orange, True, 5, True)
        tmp.channels(6) = New channel("FL Red", 140, Color.Red, True, 6, True)
        tmp.SerialNumber = Galraren_SerNr
        tmp.HardwareNr = Galraren_HardwareNr
        tmp.hasCurvature = True
        tmp.hasExternalSupply = True
        ' The ratio and offset equal the values Defaults already set; only the trigger level
        ' constant differs, at 1.14.
        tmp.sampleSpeedRatio = 0.00793
        tmp.triggerlevelConstant = 1.14
        tmp.triggerlevelOffset = 0.0
        tmp.CheckIfEverythingIsOkTimerTextBox = 20
        ' Defaults sets no machineConfigurationRelease, so every preset stamps its own release
        ' marker before returning.
        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2014, 5, 1))
        Return tmp
    End Function

    Function Galdera() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "Galdera"
        tmp.SampleCorespeed = 2.2 'um/ms
        tmp.hasSubmode = True
        ' Only output 1 is replaced. The four side-scatter and fluorescence channels below all
        ' pass 1 as their fifth argument, which ties them to this single low-sensitivity switch.
        tmp.digitalOutputs(1) = New digitalOutput("Low sensitivity", True, New Point(321, 10), DI_Type.ChannelHighLow)
        ' Upper bound 5 gives six channels, with a single FWS in place of a left and right pair.
        ReDim tmp.channels(5)
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS", 130, Color.Black, True)
        tmp.channels(2) = New channel("SWS", 132, Color.Blue, True, 1, True)
        tmp.channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, 1, True)
        tmp.channels(4) = New channel("FL Orange", 136, Color.Orange, True, 1, True)
        tmp.channels(5) = New channel("FL Red", 138, Color.Red, True, 1, True)
        tmp.SerialNumber = Galdera_SerNr
        tmp.HardwareNr = Galdera_HardwareNr
        tmp.hasExternalSupply = True
        tmp.sampleSpeedRatio = 0.00793
        tmp.triggerlevelOffset = 0
        tmp.hasWaterDetectionSensor = True
        tmp.hasPressureSensor = True
        tmp.LaserWarmingUpTime = 230
        tmp.FlushTime = 50

        tmp.hasBypassPinchValve = True
        tmp.setHasPic(True)
        tmp.PIC = New PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New DCSamplePump(0.1, New Date(2010, 12, 5), 0.00007)

        ' hasVref is switched on together with a Vref_V of 2.481, replacing the 2.5 baseline.
        ' EvdeRix and EvdeRix_buoy use the same pair.
        tmp.hasVref = True
        tmp.Vref_V = 2.481

        ' Output 0 is edited in place, so it keeps the point assigned in Defaults. It is hidden
        ' while it is typed PinchValveBypass, and EvdeRix, EvdeRix_buoy, cytodoosje and ALTEREL
        ' repeat this edit.
        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2011, 7, 25))
        Return tmp
    End Function

    Function EvdeRix() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "EvdeRix"
        tmp.SampleCorespeed = 2.2 'um/ms
        tmp.hasSubmode = True
        ' An array initializer replaces ReDim here. The FWS entries pass an extra False, and the
        ' four detector channels pass a number triple instead of the number-and-flag pair the
        ' other presets use.
        tmp.channels = New channel() _
            { _
              New channel("Trigger1", 0, Color.Gray, False), _
              New channel("FWS L", 130, Color.Black, True, False), _
              New channel("FWS R", 132, Color.Black, True, False), _
              New channel("SWS", 134, Color.Blue, True, 3, 0, 110), _
              New channel("FL Yellow", 136, Color.Yellow, True, 4, 0, 110), _
              New channel("FL Orange", 138, Color.Orange, True, 5, 0, 110), _
              New channel("FL Red", 140, Color.Red, True, 6, 0, 120) _
            }
            'sw,yell,orange : attnuator 110; red is attenuator 120 (ditto with gain 110)
        tmp.hasCurvature = True

        ' Three six-entry byte presets. The first two entries are 0 in each, and each later array
        ' adds 10 to the last four entries of the one before, for example 55 → 65 → 75 and 80 → 90
        ' → 100.
        tmp.CytoUSBSettings.setPMTLevelPresets( _
            New Byte() {0, 0, 55, 75, 75, 80}, _
            New Byte() {0, 0, 65, 85, 85, 90}, _
            New Byte() {0, 0, 75, 95, 95, 100})

        tmp.SerialNumber = EvdeRix_SerNr
        tmp.HardwareNr = EvdeRix_HardwareNr
        ' Lists one earlier hardware number alongside the current HardwareNr.
        tmp.OldHardwareNrs = New String() {"FTDXC4M8"}
        tmp.sampleSpeedRatio = 0.00793
        tmp.triggerlevelOffset = 0
        tmp.hasImageAndFlow = True
        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        ' Outputs 5 and 6 take the DSP setup and reset roles by in-place edits, while outputs 3
        ' and 4 keep their unused defaults.
        tmp.digitalOutputs(5).name = "DSP setup"
        tmp.digitalOutputs(5).type = DI_Type.DSPSetup
        tmp.digitalOutputs(6).name = "DSP reset"
        tmp.digitalOutputs(6).type = DI_Type.DSPReset

        tmp.setHasPic(True)
        tmp.PIC = New PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2CTemp_System = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CPMTLevelControl = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New DCSamplePump(0.1, New Date(2010, 12, 5), 0.00007)

        tmp.hasWaterDetectionSensor = True
        tmp.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
        tmp.PIC.WaterSensor = True

        tmp.hasVref = True
        tmp.Vref_V = 2.481
        ' The constructor reads tmp.channels(3), so the channel array must be complete before this
        ' call. Here index 3 is SWS, while in EvdeRix_buoy and cytodoosje it is FL Yellow.
        tmp.iif = New IIFSettings(
             0, 0, 0, 0, 1280, 1024, True, False, 0,
               True, True, tmp.channels(3), True,
               170496, 0.67, 460800)

        ' Every preset that builds IIFSettings sets the same minimum DSP version string right
        ' after the constructor call. A value set before `tmp.iif = New IIFSettings(...)` would be
        ' lost with the replaced object.
        tmp.iif.minimumRequiredDSPVersion = "20110223"
        tmp.DSPRecognizeString = "USB Serial Port (COM"

        tmp.DSPUseFTDICodeForRecognition = True
        ' RS232Handshaking lives on the IIFSettings object created above, so this line must follow
        ' that constructor call.
        tmp.iif.RS232Handshaking = Handshake.RequestToSend
        tmp.DSPRS232FTDICode = "FTE4I36O"

        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2015, 06, 25))
        Return tmp
    End Function

    Function EvdeRix_buoy() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "EvdeRix_buoy"
        tmp.SampleCorespeed = 2.2 'um/ms
        ' Upper bound 5 drops the seventh default channel, FL Green, leaving one FWS and four
        ' detector channels.
        ReDim tmp.channels(5)
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS", 130, Color.Black, True)
        tmp.channels(2) = New channel("SWS", 132, Color.Blue, True)
        tmp.channels(3) = New channel("FL Yellow", 134, Color.Yellow, True)
        tmp.channels(4) = New channel("FL Orange", 136, Color.Orange, True)
        tmp.channels(5) = New channel("FL Red", 138, Color.Red, True)
        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True
        ' Setup is on output 6 and reset on output 5 here, the reverse of EvdeRix and ALTEREL.
        tmp.digitalOutputs(6).name = "DSP setup"
        tmp.digitalOutputs(6).type = DI_Type.DSPSetup
        tmp.digitalOutputs(5).name = "DSP reset"
        tmp.digitalOutputs(5).type = DI_Type.DSPReset

        tmp.SerialNumber = EvdeRix_buoy_SerNr
        tmp.HardwareNr = EvdeRix_buoy_HardwareNr
        tmp.OldHardwareNrs = New String() {"FTEIAUZY"}
        tmp.triggerlevelOffset = 0
        tmp.hasImageAndFlow = True
        ' This PIC also gets a turn-on timer and an external supply mode that combines the
        ' internal battery and an external supply. The matching voltage limit is set at the end of
        ' the function.
        tmp.setHasPic(True)

        tmp.PIC = New PICSettings
        tmp.PIC.ConcentrationCounter = True

        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True
        tmp.PIC.HallSensor = True
        tmp.PIC.I2CTemp_System = True
        tmp.PIC.I2CTemp_Buoy = True
        tmp.PIC.WaterSensor = True

        tmp.PIC.TurnOnTimer = True
        tmp.PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Normal
        tmp.PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_ExternalSupply

        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        tmp.hasVref = True
        tmp.Vref_V = 2.481

        tmp.iif = New IIFSettings(
            0, 0, 0, 0, 1280, 1024, True, False, 0,
               True, True, tmp.channels(3), True, _
               170496, 0.67, 460800)

        tmp.iif.minimumRequiredDSPVersion = "20110223"
        tmp.DSPRecognizeString = "USB Serial Port (COM"

        tmp.DSPRS232FTDICode = "FTE4I2XV"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = Handshake.RequestToSend

        ' EvdeRix_buoy asks for 8-bit images and cytodoosje for 16-bit, while EvdeRix and ALTEREL
        ' keep whatever IIFSettings sets by default.
        tmp.iif.BitDepth = BitDepth.Mono8
        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2014, 02, 01))

        'extra cam power relais added
        tmp.iif.CamPowerThroughUSB = True
        ' SensorLimit(11, 15) bounds the external supply voltage for this preset only. The V10
        ' block uses the same type for IntRecharge with (-1, 2500).
        tmp.SensorLimits.ExtSupplyPowerVoltage = New SensorHealthLimits.SensorLimit(11, 15)
        Return tmp
    End Function

    Function cytodoosje() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "cytodoosje"
        tmp.SampleCorespeed = 2.2 'um/ms
        ReDim tmp.channels(5)
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS", 130, Color.Black, True)
        tmp.channels(2) = New channel("SWS", 132, Color.Blue, True)
        tmp.channels(3) = New channel("FL Yellow", 134, Color.Yellow, True)
        tmp.channels(4) = New channel("FL Orange", 136, Color.Orange, True)
        tmp.channels(5) = New channel("FL Red", 138, Color.Red, True)
        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True
        tmp.digitalOutputs(6).name = "DSP setup"
        tmp.digitalOutputs(6).type = DI_Type.DSPSetup
        tmp.digitalOutputs(5).name = "DSP reset"
        tmp.digitalOutputs(5).type = DI_Type.DSPReset

        tmp.SerialNumber = cytodoosje_SerNr
        tmp.HardwareNr = cytodoosje_HardwareNr
        ' New String(0) {} has upper bound 0, so this is a one-element array whose entry is
        ' Nothing, not an empty list.
        tmp.OldHardwareNrs = New String(0) {}
        tmp.triggerlevelOffset = 0
        tmp.hasImageAndFlow = True
        tmp.setHasPic(True)

        ' Only the concentration counter is enabled on this PIC. hasVref and the water sensor stay
        ' at their Defaults values, unlike EvdeRix_buoy.
        tmp.PIC = New PICSettings
        tmp.PIC.ConcentrationCounter = True

        tmp.EnableHardwareConcentration = False
        tmp.hasDCSamplePump = True
        tmp.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

        tmp.iif = New IIFSettings(
         0, 0, 0, 0, 1280, 1024, True, False, 0,
            True, True, tmp.channels(3), True,
            170496, 0.67, 460800)

        tmp.iif.minimumRequiredDSPVersion = "20110223"
        tmp.DSPRecognizeString = "USB Serial Port (COM"

        tmp.DSPRS232FTDICode = "FTGAMBQP"
        tmp.DSPUseFTDICodeForRecognition = True
        tmp.iif.RS232Handshaking = Handshake.RequestToSend

        tmp.iif.BitDepth = BitDepth.Mono16 'USB camera will support 16bits depth
        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2014, 01, 31))
        'extra cam power relais added
        tmp.iif.CamPowerThroughUSB = True
        Return tmp
    End Function

    Function ALTEREL() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "ALTEREL"
        tmp.SampleCorespeed = 1.47 'um/ms ALTEREL
        ' Upper bound 9 gives ten entries. Entries 7 and 8 are non-data entries with number 0, so
        ' FL Yellow sits last at index 9 and takes number 146, while 142 and 144 go unused.
        ReDim tmp.channels(9)
        tmp.LaserWarmingUpTime = 180
        tmp.FlushTime = 50
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS L", 130, Color.Black, True)  'let 130 part of 120. Difference willl be detected by amplitude: predefined in AlterelImageAcqusition.cs, not here
        tmp.channels(2) = New channel("FWS R", 132, Color.Black, True)   'idem: make attenuated
        tmp.channels(3) = New channel("SWS", 134, Color.Blue, True, 1, True)
        tmp.channels(4) = New channel("FL Orange", 136, Color.Orange, True, 2, True)
        tmp.channels(5) = New channel("FL Red", 138, Color.Red, True, 2, True)
        tmp.channels(6) = New channel("2 FL Red", 140, Color.Fuchsia, True, 2, True) ' ~and scale -
        tmp.channels(7) = New channel("DSP", 0, Color.Gray, False) 'extra DSP's. only one DSP per defaults
        tmp.channels(8) = New channel("Trigger2", 0, Color.Gray, False)
        tmp.channels(9) = New channel("FL Yellow", 146, Color.Yellow, True, 2, True)

        tmp.digitalOutputs(0).name = "Bypass PinchValve"
        tmp.digitalOutputs(0).type = DI_Type.PinchValveBypass
        tmp.digitalOutputs(0).Visible = False
        tmp.hasBypassPinchValve = True

        ' Both low switches are edited in place and made visible. In the channels above, the fifth
        ' argument is 1 for SWS and 2 for each fluorescence channel, matching these output
        ' indices.
        tmp.digitalOutputs(1).name = "SWS low"
        tmp.digitalOutputs(1).location = New Point(315, 10)
        tmp.digitalOutputs(1).Visible = True
        tmp.digitalOutputs(1).type = DI_Type.ChannelHighLow
        tmp.digitalOutputs(2).name = "Fl low"
        tmp.digitalOutputs(2).location = New Point(315, 10)
        tmp.digitalOutputs(2).Visible = True
        tmp.digitalOutputs(2).type = DI_Type.ChannelHighLow

        tmp.digitalOutputs(5).name = "DSP setup"
        tmp.digitalOutputs(5).type = DI_Type.DSPSetup
        tmp.digitalOutputs(6).name = "DSP reset"
        tmp.digitalOutputs(6).type = DI_Type.DSPReset

        tmp.digitalOutputs(7).name = "External Triggerled"
        tmp.digitalOutputs(7).type = DI_Type.ExternalTriggerLed
        ' Output 7 was just typed ExternalTriggerLed, and the feedback LED number is moved from
        ' the default 6 to the same index, 7.
        tmp.ExternalTriggerFeedbackLed = 7

        tmp.setHasPic(True)

        tmp.PIC = New PICSettings
        tmp.PIC.ConcentrationCounter = True
        tmp.EnableHardwareConcentration = False
        tmp.PIC.I2CTemp_Sheath = True
        tmp.PIC.I2C = True
        tmp.PIC.I2CAbsPressure = True
        tmp.PIC.I2CDiffPressure = True

        '--- analog settings:
        tmp.SerialNumber = ALTEREL_SerNr
        tmp.HardwareNr = ALTEREL_HardwareNr
        tmp.hasCurvature = True
        tmp.hasExternalSupply = True
        tmp.sampleSpeedRatio = 0.007749
        tmp.triggerlevelConstant = 1.08
        tmp.triggerlevelOffset = -4
        tmp.hasImageAndFlow = True
        ' ALTEREL passes tmp.channels(3), which is SWS here. It also uses 255744 and 0.74444443
        ' where the other image-and-flow presets pass 170496 and 0.67.
        tmp.iif = New IIFSettings(
                 0, 0, 0, 0, 1280, 1024, True, False, 0,
                         True, True, tmp.channels(3), True,
                         255744, 0.74444443, 460800)

        ' ALTEREL is the only preset here that sets a camera delay factor.
        tmp.iif.CameraDelayFactor = 1.5
        tmp.iif.RS232Handshaking = Handshake.RequestToSend

        tmp.iif.minimumRequiredDSPVersion = "20110223"
        tmp.DSPRecognizeString = "USB Serial Port (COM"
        tmp.DSPRS232FTDICode = "FTE4I64A"

        tmp.DSPUseFTDICodeForRecognition = True
        ' ALTEREL is also the only preset with an external trigger, which is configured as pulsed.
        tmp.HasExternalTrigger = True
        tmp.ExternalTriggerIsPulse = True
        tmp.hasExternalPump = True
        tmp.ExternalPumpTime_OverlapWithNormalFlush = 15
        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2013, 7, 2))
        Return tmp
    End Function


    Function Melravan() As SolraVikSetting
        Dim tmp As SolraVikSetting
        tmp = Defaults(ElectronicType.Garrinor)
        tmp.name = "Melravan"
        tmp.SampleCorespeed = 2.2 'um/ms
        'For old versions the DSP settings is an extra channel of the SWS channel. 
        'Since new version in Melravan Machine, 21 Apr 2010. The DSP settings are used from the machine settings
        tmp.digitalOutputs(3) = New digitalOutput("SWS low", True, New Point(321, 10), DI_Type.ChannelHighLow)
        tmp.digitalOutputs(4) = New digitalOutput("FL Yellow low", True, New Point(321, 26), DI_Type.ChannelHighLow)
        tmp.digitalOutputs(5) = New digitalOutput("FL Orange low", True, New Point(321, 42), DI_Type.ChannelHighLow)
        tmp.digitalOutputs(6) = New digitalOutput("FL Red low", True, New Point(321, 58), DI_Type.ChannelHighLow)
        ReDim tmp.channels(6)
        tmp.channels(0) = New channel("Trigger1", 0, Color.Gray, False)
        tmp.channels(1) = New channel("FWS L", 130, Color.Black, True)
        tmp.channels(2) = New channel("FWS R", 132, Color.Black, True)
        tmp.channels(3) = New channel("SWS", 134, Color.Blue, True, 3, True)
        tmp.channels(4) = New channel("FL Yellow", 136, Color.Yellow, True, 4, True)
        tmp.channels(5) = New channel("FL Orange", 138, Color.Orange, True, 5, True)
        tmp.channels(6) = New channel("FL Red", 140, Color.Red, True, 6, True)
        tmp.SerialNumber = Melravan_SerNr
        tmp.HardwareNr = Melravan_HardwareNr
        tmp.hasCurvature = True
        tmp.hasExternalSupply = True
        tmp.sampleSpeedRatio = 0.00793
        tmp.triggerlevelOffset = 0
        tmp.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2011, 7, 3))
        Return tmp
    End Function

End Module
End Namespace
