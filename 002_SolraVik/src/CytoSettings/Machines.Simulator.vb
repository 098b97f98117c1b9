' Builds the factory SolraVikSetting for each known instrument and for the simulator. Each machine
' function takes Defaults(ElectronicType.Ruud), overwrites the fields that differ inside a With
' block and returns the result. Scoop instead edits the setting it is given, and Simulator starts
' from Cysaza and may take another instrument's settings found by getCytoSettings. Order inside a
' function matters: channel arrays are built before IIFSettings, which receives one of their rows,
' and PIC flags are set only after a new PICSettings is assigned. Color and Point come from
' System.Drawing, and Handshake comes from System.IO.Ports.
Imports System.Drawing
Imports System.IO.Ports

Namespace CytoSettings
    Partial Public Module Machines

        ' Indices into a preset's digital outputs and channels, for the presets below that name them.
        Public Const DOBypassPinchValve As Integer = 0
        ''' <summary>
        ''' Slots 5 and 6 are named and typed in place on elements Defaults already created, so its
        ''' digitalOutputs array must have at least seven entries for these assignments to work.
        ''' </summary>
        Public Const DODSPReset As Integer = 5
        Public Const DODSPSetup As Integer = 6
        ''' <summary>
        ''' ChannelTrigger through ChannelFL3 (0 to 6) match the seven-row layouts of Caldenia,
        ''' ZENDENIX, IxroRio and Xiamen. Layouts filled with literal indices, such as Sorter's, do
        ''' not follow these names: there index 2 is SWS.
        ''' </summary>
        Public Const ChannelTrigger As Integer = 0
        Public Const ChannelFWS_L As Integer = 1
        Public Const ChannelFWS_R As Integer = 2
        Public Const ChannelSWS As Integer = 3
        Public Const ChannelFL1 As Integer = 4
        Public Const ChannelFL2 As Integer = 5
        Public Const ChannelFL3 As Integer = 6
        ''' <summary>
        ''' ChannelDSP and ChannelTrigger2 (7 and 8) line up with the DSP and Trigger2 rows of the
        ''' ten-row URI layout and the twelve-row ZALBENIX layout. ChannelFL5 (9) is used only by
        ''' URI.
        ''' </summary>
        Public Const ChannelDSP As Integer = 7
        Public Const ChannelTrigger2 As Integer = 8
        Public Const ChannelFL5 As Integer = 9
        ''' <summary>
        ''' Because it is an alias, ChannelIIFTrigger follows ChannelSWS: changing ChannelSWS also
        ''' changes which row each IIFSettings call below receives.
        ''' </summary>
        Public Const ChannelIIFTrigger As Integer = ChannelSWS

        ''' <summary>
        ''' Builds the settings for a simulated instrument. It starts from Cysaza and, when
        ''' SimulateSerialNumber names a known instrument, uses that instrument's settings instead,
        ''' so the simulator reproduces its channels and options.
        ''' </summary>
        Function Simulator() As SolraVikSetting
            ' Cysaza is the fallback; it is returned, renamed to SIM, whenever no known instrument
            ' matches.
            Dim Sim As SolraVikSetting = Cysaza()

            ' Nothing or an empty string means no instrument was chosen, and the Cysaza settings
            ' are kept apart from the identity fields set at the end.
            If Not String.IsNullOrEmpty(SimulateSerialNumber) Then
                Dim SN As SolraVikSetting = getCytoSettings(SimulateSerialNumber)
                ' The lookup result is only taken when its SerialNumber or machineName equals the
                ' requested text, so SimulateSerialNumber may hold either one. Any other result,
                ' including Nothing, leaves Sim on Cysaza.
                If SN IsNot Nothing AndAlso (SN.SerialNumber = SimulateSerialNumber OrElse SN.machineName = SimulateSerialNumber) Then
                    Sim = SN
                End If
            End If

            Select Case Sim.HighVoltageType
                Case ElectronicType.Ruud
                Case ElectronicType.Hans
            End Select

            ' These three identity fields are overwritten after the source is chosen, so the
            ' result reads SIM whichever source was used, while channels, PIC and IIF fields keep
            ' the source's values. Example: with an empty SimulateSerialNumber, the result is
            ' Cysaza's settings with name, SerialNumber and HardwareNr all set to SIM.
            Sim.name = "SIM"
            Sim.SerialNumber = "SIM"
            Sim.HardwareNr = "SIM"
            Return Sim

        End Function

#Region "Machines"

        ''' <summary>
        ''' Factory settings for Caldenia. Like the other machine functions it starts from
        ''' Defaults(ElectronicType.Ruud) and overrides only what differs, so any field not set here
        ''' keeps its default value.
        ''' </summary>
        Public Function Caldenia() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "Caldenia"
                .SampleCorespeed = 2.2
                ' Seven rows, indices 0 to 6, so the named channel constants address them
                ' directly. The integers 3 to 6 in the SWS to FL Red rows equal each row's own
                ' index, and only FL Red passes two further arguments (0, 120).
                .channels = New channel() {New channel("Trigger1", 0, Color.Gray, False, False),
                        New channel("FWS L", 130, Color.Black, True, False),
                        New channel("FWS R", 132, Color.Black, True, False),
                        New channel("SWS", 134, Color.Blue, True, 3),
                        New channel("FL Yellow", 136, Color.Yellow, True, 4),
                        New channel("FL Orange", 138, Color.Orange, True, 5),
                        New channel("FL Red", 140, Color.Red, True, 6, 0, 120)}
                .hasCurvature = True
                ' Three presets of eight bytes each. At each position the values rise from the
                ' first preset to the third; for example, position 2 gives 55, 60 and 65, while
                ' most positions give 75, 85 and 95.
                .CytoUSBSettings.setPMTLevelPresets(New Byte() {75, 75, 55, 75, 75, 80, 75, 75}, New Byte() {85, 85, 60, 85, 85, 90, 85, 85}, New Byte() {95, 95, 65, 95, 95, 100, 95, 95})
                .triggerlevelOffset = -4.771536313
                .triggerlevelConstant = 1.065716398
                .SerialNumber = Caldenia_SerNr
                .HardwareNr = Caldenia_HardwareNr

                ' setHasPic runs first and PIC is then replaced by a fresh PICSettings. Every PIC
                ' flag below therefore starts from PICSettings' own initial values, and nothing in
                ' the PIC object left by Defaults carries over.
                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False
                .PIC.I2C = True

                .PIC.I2CPMTLevelControl = True
                .PIC.I2CTemp_Sheath = True
                .PIC.I2CTemp_PMT = False
                .PIC.I2CTemp_Laser = True
                .PIC.I2CTemp_System = True
                .PIC.I2CAbsPressure = True
                .PIC.I2CDiffPressure = True
                .PIC.HallSensor = True
                .PIC.I2CSheathPump = True
                .PIC.DefaultSheathSpeed = 63.9

                .hasDCSamplePump = True
                ' Every function here that creates a DCSamplePump passes the same three
                ' constructor arguments, so a change meant for one instrument belongs in its own
                ' function only.
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)

                ' Configure sets the label, a flag and the type in one call on the slot Defaults
                ' created. The other functions set .name and .type separately and leave that flag
                ' as it was.
                .digitalOutputs(DOBypassPinchValve).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
                .digitalOutputs(DODSPReset).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
                .digitalOutputs(DODSPSetup).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)

                .hasBypassPinchValve = True
                .hasVref = True

                .hasImageAndFlow = True
                ' This must follow the channel assignment above. IIFSettings receives the row
                ' object at ChannelSWS (3, the SWS row), and building it earlier would hand over a
                ' row from the Defaults array instead.
                .iif = New IIFSettings(.channels(ChannelSWS), 14.53, 0, 16, 170496, -1)
                .iif.minimumRequiredDSPVersion = "20110223"

                ' The recognition text is the same for every IIF instrument here, while the FTDI
                ' code differs per instrument, so the code is the only one of the two that tells
                ' them apart.
                .DSPRecognizeString = "USB Serial Port (COM"
                .DSPRS232FTDICode = "FTE4MDS3"
                ' RequestToSend selects RTS/CTS hardware flow control for the serial port. Sorter
                ' does not set this and keeps the value IIFSettings gives it.
                .iif.RS232Handshaking = Handshake.RequestToSend
                .DSPUseFTDICodeForRecognition = True
                .iif.CamPowerThroughUSB = True
                .LaserWarmingUpTime = 300
                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2017, 8, 14))
            End With
            Return s
        End Function

        ''' <summary>
        ''' Factory settings for the sorter: six channel rows, IIF enabled with EnableIIFCamera off,
        ''' and the only function here that sets isSorter to True.
        ''' </summary>
        Public Function Sorter() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "Sorter"
                .SampleCorespeed = 2.2
                ' ReDim without Preserve discards the channel rows from Defaults and creates six
                ' new slots (upper bound 5), each of which is filled below.
                ReDim .channels(5)
                .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(1) = New channel("FWS", 130, Color.Black, True, False)
                .channels(2) = New channel("SWS", 132, Color.Blue, True, False)
                .channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, False)
                .channels(4) = New channel("FL Orange", 136, Color.Orange, True, False)
                .channels(5) = New channel("FL Red", 138, Color.Red, True, False)

                ' Only name and type change on the slots Defaults created, and their other members
                ' keep their defaults. URI and ALVOLIO_ALVILIX instead replace whole slots with
                ' new objects.
                .digitalOutputs(DODSPSetup).name = "DSP setup"
                .digitalOutputs(DODSPSetup).type = digitalOutput.DI_Type.DSPSetup
                .digitalOutputs(DODSPReset).name = "DSP reset"
                .digitalOutputs(DODSPReset).type = digitalOutput.DI_Type.DSPReset

                .SerialNumber = Sorter_SerNr
                .HardwareNr = Sorter_HardwareNr
                .hasCurvature = False
                .triggerlevelOffset = -4
                .hasImageAndFlow = True
                .EnableIIFCamera = False
                .EnableIIFCamera = False
                ' This comes after the channel rows because it receives the row at
                ' ChannelIIFTrigger (3), which in this six-row layout is FL Yellow. Compared with
                ' the GALROBEX and Xiamen calls, only the thirteenth argument differs (False
                ' here).
                .iif = New IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(ChannelIIFTrigger), False, 170496, 0.67, 460800)
                .iif.minimumRequiredDSPVersion = "20110223"
                .DSPRecognizeString = "USB Serial Port (COM"
                .DSPUseFTDICodeForRecognition = True
                .DSPRS232FTDICode = "FTE4MJ1J"
                .isSorter = True
                .EnableCompressIIFImages = False
                .hasDCSamplePump = True
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)

                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False
                .PIC.I2CTemp_Sheath = True
                .PIC.I2C = True
                .PIC.I2CAbsPressure = True
                .PIC.I2CDiffPressure = True
                .PIC.HallSensor = True
                .PIC.I2CSheathPump = True
                .PIC.DefaultSheathSpeed = 59.6

                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2014, 12, 4))
            End With
            Return s
        End Function

        ''' <summary>
        ''' Factory settings for the instrument named "GALROBEX (Wuxi)".
        ''' </summary>
        Public Function Mireto_GALROBEX() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "GALROBEX (Wuxi)"
                .SampleCorespeed = 2.2
                ' Submode is turned off here, while URI and IxroRio turn it on with their own
                ' state times.
                .hasSubmode = False
                ReDim .channels(5)
                .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)

                .channels(1) = New channel("FWS", 130, Color.Black, True, False)
                .channels(2) = New channel("SWS", 132, Color.Blue, True, False)
                .channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, False)
                .channels(4) = New channel("FL Orange", 136, Color.Orange, True, False)
                .channels(5) = New channel("FL Red", 138, Color.Red, True, False)
                .SerialNumber = Mireto_GALROBEX_SerNr
                .HardwareNr = Mireto_GALROBEX_HardwareNr

                .sampleSpeedRatio = 0.00793
                .triggerlevelConstant = 1.14
                .triggerlevelOffset = 0
                .DisableResetDSP = False
                .hasImageAndFlow = True
                .digitalOutputs(DODSPSetup).name = "DSP setup"
                .digitalOutputs(DODSPSetup).type = digitalOutput.DI_Type.DSPSetup
                .digitalOutputs(DODSPReset).name = "DSP reset"
                .digitalOutputs(DODSPReset).type = digitalOutput.DI_Type.DSPReset

                ' Same arguments as Xiamen's IIFSettings call. It reads the row at index 3, which
                ' is FL Yellow in this six-row layout, so it must stay after the channels are
                ' built.
                .iif = New IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(ChannelIIFTrigger), True, 170496, 0.67, 460800)
                .iif.minimumRequiredDSPVersion = "20110223"
                .iif.RS232Handshaking = Handshake.RequestToSend
                .DSPUseFTDICodeForRecognition = True
                .DSPRecognizeString = "USB Serial Port (COM"
                .DSPRS232FTDICode = "FTE4I62T"

                ' No PICSettings is created here, unlike the machines that call setHasPic(True),
                ' so PIC keeps whatever Defaults left in it.
                .setHasPic(False)
                .digitalOutputs(DOBypassPinchValve).name = "Bypass PinchValve"
                .digitalOutputs(DOBypassPinchValve).type = digitalOutput.DI_Type.PinchValveBypass
                ' The bypass output is made visible here, while IxroRio and Xiamen configure the
                ' same slot but hide it.
                .digitalOutputs(DOBypassPinchValve).Visible = True
                .hasBypassPinchValve = True
                .hasExternalSupply = True
                .LaserWarmingUpTime = 100
                .FlushTime = 100
                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2011, 10, 28))
            End With
            Return s
        End Function

        Public Function ALVOLIO_ALVILIX() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "ALVOLIO_RALVOLIX"
                .SampleCorespeed = 2.2
                ReDim .channels(5)
                .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(1) = New channel("FWS", 130, Color.Black, True, False)
                ' The integer after True matches the digitalOutputs slot labelled for that
                ' channel: 1 for SWS (slot 1, "SWS low") and 2 for the three fluorescence rows
                ' (slot 2, "Fluorescence low").
                .channels(2) = New channel("SWS", 132, Color.Blue, True, 1, True)
                .channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, 2, True)
                .channels(4) = New channel("FL Orange", 136, Color.Orange, True, 2, True)
                .channels(5) = New channel("FL Red", 138, Color.Red, True, 2, True)

                ' Both slots get new objects rather than edited ones. Their Point positions differ
                ' by 16 in Y, the same spacing URI uses for its five switches.
                .digitalOutputs(1) = New digitalOutput("SWS low", True, New Point(321, 10), digitalOutput.DI_Type.ChannelHighLow)
                .digitalOutputs(2) = New digitalOutput("Fluorescence low", True, New Point(321, 26), digitalOutput.DI_Type.ChannelHighLow)

                .SerialNumber = ALVOLIO_ALVILIX_SerNr
                .HardwareNr = ALVOLIO_ALVILIX_HardwareNr
                ' PIC is replaced with a fresh object before its flags are set. Concentration
                ' counting, I2C and the turn-on timer are explicitly off here, while the Hall
                ' sensor is on.
                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = False
                .PIC.I2C = False
                .PIC.TurnOnTimer = False
                .hasDCSamplePump = True
                .PIC.HallSensor = True


                .hasVref = True
                .hasDCSamplePump = True
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
                .FlushTime = 100
                .LaserWarmingUpTime = 100


                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2017, 6, 26))
            End With
            Return s
        End Function

        'Specific settings for Scoop
        Public Function Scoop(s As SolraVikSetting) As SolraVikSetting
            ' Works on the setting passed in instead of calling Defaults, so every field other
            ' than name and channels stays as the caller supplied it.
            With s
                .name = "Scoop"
                ' Two rows only, so any channel constant above ChannelFWS_L (1) points past the
                ' end of this array.
                ReDim .channels(1)
                .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(1) = New channel("Channel 1", 130, Color.Black, True, False)
            End With
            Return s
        End Function

        Public Function MireTo_GALTETO() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "Shanghai"
                .HardwareNr = MireTo_GALTETO_HardwareNr
                .SerialNumber = MireTo_GALTETO_SerNr

                ' SampleCorespeed 2 matches ZENDENIX and URI; the other functions that set it use
                ' 2.2.
                .SampleCorespeed = 2

                ReDim .channels(5)

                .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(1) = New channel("FWS", 130, Color.Black, True, False)
                .channels(2) = New channel("SWS", 132, Color.Blue, True, False)
                .channels(3) = New channel("FL Yellow", 134, Color.Yellow, True, False)
                .channels(4) = New channel("FL Orange", 136, Color.Orange, True, False)
                .channels(5) = New channel("FL Red", 138, Color.Red, True, False)

                .sampleSpeedRatio = 0.00737
                .triggerlevelConstant = 1.14
                .triggerlevelOffset = 0
                .hasExternalSupply = True
                .hasDCSamplePump = True
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
                .hasVref = True

                ' PIC is rebuilt fresh, and only the concentration counter, I2C, Hall sensor and
                ' sheath pump flags are set, leaving the rest at PICSettings' initial values.
                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False

                .PIC.I2C = True
                .PIC.HallSensor = True

                .PIC.I2CSheathPump = True
                .PIC.DefaultSheathSpeed = 59.6
                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2013, 7, 9))
            End With
            Return s
        End Function

        Public Function ZALBENIX() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "ZALBENIX"
                .HardwareNr = ZALBENIX_HardwareNr
                .SerialNumber = ZALBENIX_SerNr

                .SampleCorespeed = 2.2

                ' Twelve rows (upper bound 11). Indices 7 and 8 are the DSP and Trigger2 rows
                ' named by ChannelDSP and ChannelTrigger2. Each LS row sits six places after the
                ' HS row of the same name: SWS at 3 and 9, FL Orange at 4 and 10, FL Red at 5 and
                ' 11.
                ReDim .channels(11)
                .channels(0) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(1) = New channel("FWS L", 130, Color.Black, True, False)
                .channels(2) = New channel("FWS R", 132, Color.Black, True, False)
                .channels(3) = New channel("SWS HS", 134, Color.Blue, True, True)
                .channels(4) = New channel("FL Orange HS", 136, Color.Orange, True, True)
                .channels(5) = New channel("FL Red HS", 138, Color.Red, True, True)
                .channels(6) = New channel("Dummy", 140, Color.Gray, False, False)
                .channels(7) = New channel("DSP", 0, Color.Gray, False, False)
                .channels(8) = New channel("Trigger2", 0, Color.Gray, False, False)
                .channels(9) = New channel("SWS LS", 146, Color.Blue, True, False)
                .channels(10) = New channel("FL Orange LS", 148, Color.Orange, True, False)
                .channels(11) = New channel("FL Red LS", 150, Color.Red, True, False)

                .sampleSpeedRatio = 0.009515
                .triggerlevelOffset = 0
                .hasCurvature = True
                ' hasExternalBatterie is set only in this function.
                .hasExternalBatterie = True

                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2010, 3, 18))
            End With
            Return s
        End Function

        Public Function ZENDENIX() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "ZENDENIX"
                .HardwareNr = ZENDENIX_HardwareNr
                ' OldHardwareNrs is a one-element array set next to HardwareNr, and IxroRio sets
                ' one the same way.
                .OldHardwareNrs = {"FTCTT5HF"}
                .SerialNumber = ZENDENIX_SerNr


                .SampleCorespeed = 2.0

                ' Same seven-row layout and arguments as Caldenia, so the named channel constants
                ' apply and ChannelIIFTrigger (3) is the SWS row.
                .channels = New channel() {New channel("Trigger1", 0, Color.Gray, False, False),
                        New channel("FWS L", 130, Color.Black, True, False),
                        New channel("FWS R", 132, Color.Black, True, False),
                        New channel("SWS", 134, Color.Blue, True, 3),
                        New channel("FL Yellow", 136, Color.Yellow, True, 4),
                        New channel("FL Orange", 138, Color.Orange, True, 5),
                        New channel("FL Red", 140, Color.Red, True, 6, 0, 120)}
                ' Six bytes per preset, with positions 0 and 1 zero in all three. Positions 2 to 5
                ' repeat Caldenia's values: 55/60/65, 75/85/95, 75/85/95 and 80/90/100.
                .CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 55, 75, 75, 80}, New Byte() {0, 0, 60, 85, 85, 90}, New Byte() {0, 0, 65, 95, 95, 100})

                .sampleSpeedRatio = 0.00793
                .triggerlevelOffset = -3.270502793
                .triggerlevelConstant = 1.067068682
                .hasExternalSupply = True
                .hasCurvature = True


                .digitalOutputs(DODSPSetup).name = "DSP setup"
                .digitalOutputs(DODSPSetup).type = digitalOutput.DI_Type.DSPSetup
                .digitalOutputs(DODSPReset).name = "DSP reset"
                .digitalOutputs(DODSPReset).type = digitalOutput.DI_Type.DSPReset
                ' Differs from Xiamen's call only in the second argument, which is -8 here instead
                ' of 0.
                .iif = New IIFSettings(0, -8, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(ChannelIIFTrigger), True, 170496, 0.67, 460800)
                .iif.minimumRequiredDSPVersion = "20110223"
                .iif.CamPowerThroughUSB = True

                .DSPRecognizeString = "USB Serial Port (COM"
                .DSPRS232FTDICode = "FTGAMD9P"

                .DSPUseFTDICodeForRecognition = True
                .iif.RS232Handshaking = Handshake.RequestToSend
                .hasImageAndFlow = True
                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False
                .PIC.I2C = True
                .PIC.I2CPMTLevelControl = True

                .PIC.FlowThroughPressureSensors = True
                .PIC.I2CAbsPressure = True
                .PIC.I2CDiffPressure = True
                .PIC.I2CTemp_Sheath = True
                .PIC.I2CTemp_System = True

                ' Among these functions, only this one sets the turn-on timer polarity, power-save
                ' mode and external-supply mode.
                .PIC.TurnOnTimer = True
                .PIC.TurnOnTimerPolarity = PICSettings.TurnOnTimerPolarityEnum.Reversed
                .PIC.PowerSaveMode = PICSettings.PowerSaveModeEnum.direct
                .PIC.ExternalSupplyPower = PICSettings.ExternalSupplyPowerModeEnum.InternalBattery_noExternalSupply
                .hasDCSamplePump = True
                .PIC.I2CSamplePump = True
                .PIC.HallSensor = True
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)

                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2019, 3, 12))
            End With
            Return s
        End Function

        Public Function URI() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "URI"
                .HardwareNr = URI_HardwareNr
                .SerialNumber = URI_SerNr

                .SampleCorespeed = 2.0
                ' All seven slots 0 to 6 are replaced with new objects. As a result, slots 5 and
                ' 6, which DODSPReset and DODSPSetup name elsewhere, here hold "SWS low" and "FL
                ' Red low".
                .digitalOutputs(0) = New digitalOutput("", False, New Point(321, 10), digitalOutput.DI_Type.UnUsed)
                .digitalOutputs(1) = New digitalOutput("", False, New Point(321, 26), digitalOutput.DI_Type.UnUsed)
                .digitalOutputs(2) = New digitalOutput("FL Green low", True, New Point(321, 10), digitalOutput.DI_Type.ChannelHighLow)
                .digitalOutputs(3) = New digitalOutput("FL Yellow low", True, New Point(321, 26), digitalOutput.DI_Type.ChannelHighLow)
                .digitalOutputs(4) = New digitalOutput("FL Orange low", True, New Point(321, 42), digitalOutput.DI_Type.ChannelHighLow)
                .digitalOutputs(5) = New digitalOutput("SWS low", True, New Point(321, 58), digitalOutput.DI_Type.ChannelHighLow)
                .digitalOutputs(6) = New digitalOutput("FL Red low", True, New Point(321, 74), digitalOutput.DI_Type.ChannelHighLow)

                ' Ten rows (upper bound 9), filled through the named constants so each index
                ' matches its constant, including ChannelFL5 at 9.
                ReDim .channels(9)

                .channels(ChannelTrigger) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(ChannelFWS_L) = New channel("FWS R", 130, Color.Black, True, False)
                .channels(ChannelFWS_R) = New channel("FWS L", 132, Color.Black, True, False)
                ' The integer after True is the digitalOutputs slot of that channel's low switch:
                ' SWS 5, FL Red 6, FL Orange 4, FL Yellow 3 and FL Green 2, each matching the
                ' labels assigned above.
                .channels(ChannelSWS) = New channel("SWS", 134, Color.Blue, True, 5, True)
                .channels(ChannelFL1) = New channel("FL Red", 136, Color.Red, True, 6, True)
                .channels(ChannelFL2) = New channel("FL Orange", 138, Color.Orange, True, 4, True)
                .channels(ChannelFL3) = New channel("FL Yellow", 140, Color.Yellow, True, 3, True)
                .channels(ChannelDSP) = New channel("DSP", 0, Color.Gray, False, False)
                .channels(ChannelTrigger2) = New channel("Trigger2", 0, Color.Gray, False, False)
                .channels(ChannelFL5) = New channel("FL Green", 146, Color.LightGreen, True, 2, True)


                .sampleSpeedRatio = 0.007044132
                .triggerlevelConstant = 1.14
                .triggerlevelOffset = 0
                .hasExternalSupply = False
                .hasSubmode = True
                ' The submode times here are 60 and 30; IxroRio uses 30 and 30.
                .State1SubModeTime = 60
                .State2SubModeTime = 30
                .hasCurvature = True
                ' Nonzero internal temperature and voltage offsets are set here, while Xiamen sets
                ' all three offsets to 0 explicitly.
                .OffsetInternalTemperature = 16
                .OffsetInternalVoltage = 128
                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False
                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2011, 8, 9))

            End With
            Return s
        End Function

        Public Function IxroRio() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "IxroRio"
                .SampleCorespeed = 2.2
                ' Same layout as Caldenia except row 2, which is Polarized instead of FWS R, so
                ' ChannelFWS_R (2) addresses the Polarized row in this instrument.
                .channels = New channel() {New channel("Trigger1", 0, Color.Gray, False, False),
                        New channel("FWS", 130, Color.Black, True, False),
                        New channel("Polarized", 132, Color.Purple, True, False),
                        New channel("SWS", 134, Color.Blue, True, 3),
                        New channel("FL Yellow", 136, Color.Yellow, True, 4),
                        New channel("FL Orange", 138, Color.Orange, True, 5),
                        New channel("FL Red", 140, Color.Red, True, 6, 0, 120)}
                .CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 55, 75, 75, 80}, New Byte() {0, 0, 60, 85, 85, 90}, New Byte() {0, 0, 65, 95, 95, 100})
                .triggerlevelOffset = -4.343854749
                .triggerlevelConstant = 1.062428524
                .SerialNumber = IxroRio_SerNr

                .OldHardwareNrs = {"DPTNIOLN"}
                .HardwareNr = IxroRio_HardwareNr

                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False
                .PIC.I2C = True
                .PIC.I2CPMTLevelControl = True
                .PIC.I2CTemp_Sheath = True
                .PIC.I2CTemp_Laser = True
                .PIC.I2CAbsPressure = True
                .PIC.I2CDiffPressure = True
                .PIC.HallSensor = True
                ' I2CFTDIPowerSwitch is enabled only in this function.
                .PIC.I2CFTDIPowerSwitch = True
                .PIC.I2CSheathPump = True
                .PIC.DefaultSheathSpeed = 65.9

                .hasDCSamplePump = True
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)

                .hasWaterDetectionSensor = True
                .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.FTDI
                .digitalOutputs(DOBypassPinchValve).name = "Bypass PinchValve"
                .digitalOutputs(DOBypassPinchValve).type = digitalOutput.DI_Type.PinchValveBypass
                .digitalOutputs(DOBypassPinchValve).Visible = False
                .hasBypassPinchValve = True

                .digitalOutputs(DODSPSetup).name = "DSP setup"
                .digitalOutputs(DODSPSetup).type = digitalOutput.DI_Type.DSPSetup
                .digitalOutputs(DODSPReset).name = "DSP reset"
                .digitalOutputs(DODSPReset).type = digitalOutput.DI_Type.DSPReset
                .hasVref = True

                ' The first two arguments are 10 and 4, where Xiamen passes 0 and 0. The row
                ' passed is SWS because this layout follows the named constants.
                .iif = New IIFSettings(10, 4, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(ChannelIIFTrigger), True, 170496, 0.67, 460800)
                .iif.minimumRequiredDSPVersion = "20110223"
                .iif.RS232Handshaking = Handshake.RequestToSend
                .DSPRecognizeString = "USB Serial Port (COM"
                .DSPRS232FTDICode = "FTFBXH52"

                .DSPUseFTDICodeForRecognition = True
                .hasImageAndFlow = True
                .hasPressureSensor = True

                .hasSubmode = True
                .State1SubModeTime = 30
                .State2SubModeTime = 30
                .LaserWarmingUpTime = 230
                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2015, 8, 25))
            End With
            Return s
        End Function

        Public Function MireTo_Xiamen() As SolraVikSetting
            Dim s As SolraVikSetting = Defaults(ElectronicType.Ruud)
            With s
                .name = "Xiamen"
                .SerialNumber = MireTo_Xiamen_SerNr
                .HardwareNr = MireTo_Xiamen_HardwareNr
                ' All three offsets are written as 0 rather than left at the values from Defaults.
                .OffsetInternalTemperature = 0
                .OffsetInternalVoltage = 0
                .OffsetPressure = 0
                .SampleCorespeed = 2.2
                ReDim .channels(6)
                .channels(ChannelTrigger) = New channel("Trigger1", 0, Color.Gray, False, False)
                .channels(ChannelFWS_L) = New channel("FWS R", 130, Color.Black, True, False)
                .channels(ChannelFWS_R) = New channel("FWS L", 132, Color.Black, True, False)
                ' Each detector row takes the seven-argument form, with the integers 3 to 6 equal
                ' to the row index as in Caldenia. The last value is 120 on every row except FL
                ' Red, which gets 110.
                .channels(ChannelSWS) = New channel("SWS", 134, Color.Blue, True, 3, 0, 120)
                .channels(ChannelFL1) = New channel("FL Yellow", 136, Color.Yellow, True, 4, 0, 120)
                .channels(ChannelFL2) = New channel("FL Orange", 138, Color.Orange, True, 5, 0, 120)
                .channels(ChannelFL3) = New channel("FL Red", 140, Color.Red, True, 6, 0, 110)
                .hasCurvature = True
                .setHasPic(True)
                .PIC = New PICSettings
                .PIC.ConcentrationCounter = True
                .EnableHardwareConcentration = False
                .PIC.I2C = True
                .PIC.I2CAbsPressure = True
                .PIC.HallSensor = True
                .PIC.I2CPMTLevelControl = True
                .PIC.I2CSheathPump = True
                .PIC.I2CSamplePump = True
                .PIC.I2CTemp_Sheath = True
                .PIC.I2CTemp_PMT = True
                .PIC.I2CTemp_Laser = True
                .PIC.DefaultSheathSpeed = 57.3

                .PIC.WaterSensor = True
                .hasWaterDetectionSensor = True
                ' The PIC's WaterSensor flag and the PICDirect connection are set together here.
                ' IxroRio uses the FTDI connection and leaves that PIC flag unset.
                .WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
                .hasDCSamplePump = True
                .DCSamplePump = New SolraVik.Calibration.SamplePump.DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
                .digitalOutputs(DOBypassPinchValve).name = "Bypass PinchValve"
                .digitalOutputs(DOBypassPinchValve).type = digitalOutput.DI_Type.PinchValveBypass
                .digitalOutputs(DOBypassPinchValve).Visible = False
                .hasBypassPinchValve = True
                .digitalOutputs(DODSPSetup).name = "DSP setup"
                .digitalOutputs(DODSPSetup).type = digitalOutput.DI_Type.DSPSetup
                .digitalOutputs(DODSPReset).name = "DSP reset"
                .digitalOutputs(DODSPReset).type = digitalOutput.DI_Type.DSPReset
                .hasVref = True

                ' Brightness and Gain are assigned after construction, so they override whatever
                ' the IIFSettings constructor set.
                .iif = New IIFSettings(0, 0, 0, 0, 1280, 1024, True, False, 0, True, True, .channels(ChannelIIFTrigger), True, 170496, 0.67, 460800)
                .iif.Brightness = 6
                .iif.Gain = 7

                .iif.minimumRequiredDSPVersion = "20110223"
                .DSPRecognizeString = "USB Serial Port (COM"
                .DSPRS232FTDICode = "FTFBXGV9"
                .DSPUseFTDICodeForRecognition = True
                .iif.RS232Handshaking = Handshake.RequestToSend
                .hasImageAndFlow = True
                ' isShallowSub is set only in this function.
                .isShallowSub = True

                .LaserWarmingUpTime = 120
                ' Positions 0 and 1 are zero, as in ZENDENIX and IxroRio, and each later position
                ' rises across the three presets; for example, position 2 goes 35, 47, 69.
                .CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 35, 51, 46, 73}, New Byte() {0, 0, 47, 69, 62, 88}, New Byte() {0, 0, 69, 93, 79, 107})
                .machineConfigurationRelease = New Serializing.VersionTrackableClass(New Date(2013, 7, 21))
            End With
            Return s
        End Function

#End Region


        'List of IDs


    End Module

End Namespace
