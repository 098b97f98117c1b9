' Builds fixed configuration presets for eight instruments, one function each. Each function takes
' a baseline from Defaults for the Ruud or V10 electronics type, overwrites its fields in place
' and returns it. The functions follow roughly the same path: identity (name, serial and hardware
' number), the channel array, PMT level presets and trigger calibration, PIC board flags, digital
' outputs, then the image-and-flow IIF settings and a configuration release stamp. They share no
' state with each other and read only Defaults and module-level serial and hardware number
' members. Order inside a function matters where IIFSettings is handed set1.channels(3), since the
' channel array must already be in place, and anything a preset leaves unassigned keeps the
' Defaults value.
Imports System.Drawing
Imports SolraVik.Calibration.SamplePump
Imports SolraVik.CytoUSBDLL

Namespace CytoSettings
    Partial Public Module Machines

        ''' <summary>
        ''' <para>Machine settings for 'Eijsden' (CS-2013-54), to be published on 18 July 2013</para>
        ''' <para>
        '''     Fluorescence channels: High Gain (HS), Low Gain (LS)
        '''     <list type="bullet">
        '''         <item>Yellow: Hamamatsu 10721-210 APD</item>
        '''         <item>Orange: Hamamatsu 10724-MOD APD</item>
        '''         <item>Red: Hamamatsu 2383-20 PMT</item>
        '''     </list>
        ''' </para>
        ''' </summary>
        Public Function Eijsden() As SolraVikSetting
            ' Starts from the Ruud-electronics baseline; every field not assigned below keeps
            ' whatever Defaults put there, so deleting an assignment here falls back to that
            ' baseline value rather than to zero or Nothing.
            Dim set1 = Defaults(ElectronicType.Ruud)
            set1.name = "Eijsden"
            ' SerialNumber and HardwareNr come from module-level members named after the machine,
            ' the same pattern every preset in this module follows.
            set1.SerialNumber = Eijsden_SerNr
            set1.HardwareNr = Eijsden_HardwareNr
            ' The trigger-level offset and constant are a per-unit pair; compare LelystadII
            ' (-2.820363128, 1.067458101) and DALDAVEL_TBA (-4.640782123, 1.066289846), so these
            ' values must not be copied between presets when cloning one.
            set1.triggerlevelOffset = -4.623715084
            set1.triggerlevelConstant = 1.071641472
            ' SampleCorespeed is 2.2 in every preset that sets it (Eijsden, LelystadII,
            ' DALDAVEL_TBA, FJTest3 and FJTest4); FJTest1, FJTest2 and Rimouski leave the Defaults
            ' value.
            set1.SampleCorespeed = 2.2

            ' pressumbly identical to lelystadII
            set1.channels = {New channel("Trigger1", 0S, Color.Gray, False, False),
                             New channel("FWS L", 130S, Color.Black, True, False),
                             New channel("FWS R", 132S, Color.Black, True, False),
                             New channel("SWS HS", 134S, Color.Blue, True, 3, 0, 110, True),
                             New channel("FL Yellow HS", 136S, Color.YellowGreen, True, 4, 0, 110, True),
                             New channel("FL Orange HS", 138S, Color.Orange, True, 5, 0, 110, True),
                             New channel("FL Red HS", 140S, Color.DarkRed, True, 6, 0, 120, True),
                             New channel("DSP", 0S, Color.Gray, False, False),
                             New channel("Trigger2", 0S, Color.Gray, False, False),
                             New channel("SWS LS", 146S, Color.DarkBlue, True, 8, 0, 110, False),
                             New channel("FL Yellow LS", 148S, Color.Yellow, True, 1, 0, 110, False),
                             New channel("FL Red LS", 150S, Color.Red, True, 2, 0, 110, False)}
            ' pressumbly identical to lelystadII
            set1.hasSeperateHighLowPMTs = True
            ' hasCurvature is True in every preset here except FJTest1 and FJTest2, which leave
            ' the Defaults value.
            set1.hasCurvature = True
            ' Three eight-byte level tables are passed in the order auto, low, high, with
            ' positions lining up across the three rows. Position 6 is 0 in all three rows for
            ' this machine, unlike DALDAVEL_TBA, where position 0 is the one held at 0. Each
            ' literal must fit a Byte (0 to 255), or the array initializer does not compile.
            set1.CytoUSBSettings.setPMTLevelPresets(
             New Byte() {60, 60, 50, 60, 60, 75, 0, 50}, ' auto
             New Byte() {66, 74, 55, 81, 80, 100, 0, 39}, ' low
             New Byte() {90, 90, 66, 90, 90, 100, 0, 66}) ' high
            set1.hasVref = True
            set1.LaserWarmingUpTime = 80  ' unknown real value
            set1.PIC.CytoSelector = False
            set1.hasBypassPinchValve = True
            set1.hasExternalPinchValve = False
            ' Output 0 becomes the bypass pinch valve to match hasBypassPinchValve, and outputs 5
            ' and 6 carry DSP reset and DSP setup, the same indices used by every Ruud preset in
            ' this module.
            set1.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            ' pressumbly identical to lelystadII
            set1.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset) '' reset DSP - iif
            set1.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup) '' setup DSP    - iif
            ' IIFSettings receives the channel object currently at index 3 (SWS HS in this
            ' layout), so the channel array must be assigned before this line; reordering the
            ' array changes which channel is passed.
            set1.iif = New IIFSettings(set1.channels(3), 6.02, 0S, 16, 170496UI, -1)
            set1.iif.minimumRequiredDSPVersion = "20110223"
            ' Every preset that turns DSPUseFTDICodeForRecognition on also sets its own
            ' DSPRS232FTDICode string next to the shared DSPRecognizeString prefix. FJTest1 to
            ' FJTest3 turn it off and set neither string, and FJTest4 sets none of the three.
            set1.DSPRecognizeString = "USB Serial Port (COM"
            set1.DSPRS232FTDICode = "FTFBXH42" 'DataElectronics FTDI code
            set1.DSPUseFTDICodeForRecognition = True
            ' The handshake value comes from System.IO.Ports.Handshake, so it governs the serial
            ' link used for the IIF DSP; every preset except FJTest4 sets RequestToSend.
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.iif.CamPowerThroughUSB = True
            set1.hasImageAndFlow = True
            set1.PIC = New PICSettings
            set1.setHasPic(True)
            ' The PIC concentration counter is on while EnableHardwareConcentration stays False.
            ' LelystadII, DALDAVEL_TBA, FJTest3 and FJTest4 use the same pairing, whereas FJTest1
            ' and FJTest2 turn both off.
            set1.PIC.ConcentrationCounter = True
            set1.EnableHardwareConcentration = False
            set1.PIC.I2C = True
            set1.PIC.I2CTemp_Sheath = True
            set1.PIC.I2CTemp_PMT = True
            set1.PIC.I2CTemp_Laser = True
            set1.PIC.I2CAbsPressure = True
            set1.PIC.I2CDiffPressure = True
            set1.PIC.I2CPMTLevelControl = True
            set1.PIC.I2CFTDIPowerSwitch = True
            set1.PIC.HallSensor = True
            set1.PIC.I2CSheathPump = True
            ' DefaultSheathSpeed is tuned per unit: 66.3 here, 65.1 on LelystadII, 66.7 on
            ' DALDAVEL_TBA, 69 on FJTest3 and 70.6 on FJTest4.
            set1.PIC.DefaultSheathSpeed = 66.3
            set1.hasDCSamplePump = True
            ' The DC sample pump is built with the same three arguments in all five presets that
            ' enable it, so a change meant for one machine must be made only in that machine's
            ' function.
            set1.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)
            ' The release stamp wraps a literal DateTime in VersionTrackableClass and is not
            ' derived from the settings above, so editing this preset leaves the stamp unchanged.
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2019, 3, 11))
            ' The object handed back is the same one Defaults returned, after all the mutations
            ' above.
            Return set1
        End Function

        ''' <summary>
        ''' <para>Machine settings for 'LelystadII' (CS-2013-51), cloned from Eijsden machine</para>
        ''' <para>
        '''     Fluorescence channels: High Gain (HS), Low Gain (LS)
        '''     <list type="bullet">
        '''         <item>Yellow: Hamamatsu 10721-210 APD</item>
        '''         <item>Orange: Hamamatsu 10724-MOD APD</item>
        '''         <item>Red: Hamamatsu 2383-20 PMT</item>
        '''     </list>
        ''' </para>
        ''' </summary>
        Public Function LelystadII() As SolraVikSetting
            ' This preset is a clone of Eijsden with the same channel array and digital outputs.
            ' It differs in the auto and low PMT rows, the trigger calibration, laser warm-up,
            ' FlushTime, the extra I2CTemp_System and I2CSamplePump flags, the CytoSelector trays
            ' and an IIF value of 8.53 instead of 6.02.
            Dim set1 = Defaults(ElectronicType.Ruud)
            set1.name = "LelystadII"
            set1.SerialNumber = LelystadII_SerNr
            set1.HardwareNr = LelystadII_HardwareNr
            set1.SampleCorespeed = 2.2

            ' Indices 0, 7 and 8 are the Trigger1, DSP and Trigger2 placeholders with 0S and two
            ' False flags, and FWS L and FWS R also use that two-Boolean overload. The other
            ' entries take three integers and a final Boolean that is True for HS and False for
            ' LS, with FL Red HS using 120 where the rest use 110. The short climbs by 2 from 130S
            ' to 140S, skips 142S and 144S, then runs 146S to 150S.
            set1.channels = {New channel("Trigger1", 0S, Color.Gray, False, False),
                             New channel("FWS L", 130S, Color.Black, True, False),
                             New channel("FWS R", 132S, Color.Black, True, False),
                             New channel("SWS HS", 134S, Color.Blue, True, 3, 0, 110, True),
                             New channel("FL Yellow HS", 136S, Color.YellowGreen, True, 4, 0, 110, True),
                             New channel("FL Orange HS", 138S, Color.Orange, True, 5, 0, 110, True),
                             New channel("FL Red HS", 140S, Color.DarkRed, True, 6, 0, 120, True),
                             New channel("DSP", 0S, Color.Gray, False, False),
                             New channel("Trigger2", 0S, Color.Gray, False, False),
                             New channel("SWS LS", 146S, Color.DarkBlue, True, 8, 0, 110, False),
                             New channel("FL Yellow LS", 148S, Color.Yellow, True, 1, 0, 110, False),
                             New channel("FL Red LS", 150S, Color.Red, True, 2, 0, 110, False)}
            set1.hasSeperateHighLowPMTs = True
            set1.hasCurvature = True
            ' The auto row differs from Eijsden only at position 0 (50 versus 60), the high row is
            ' identical, and the low row is this unit's own.
            set1.CytoUSBSettings.setPMTLevelPresets(
                New Byte() {50, 60, 50, 60, 60, 75, 0, 50}, ' auto
                New Byte() {52, 70, 48, 76, 72, 85, 0, 30}, ' low
                New Byte() {90, 90, 66, 90, 90, 100, 0, 66}) ' high
            set1.hasVref = True
            ' LelystadII uses 120 here, the same as DALDAVEL_TBA and FJTest3, while Eijsden uses
            ' 80.
            set1.LaserWarmingUpTime = 120
            ' FlushTime is set to 50 only here among the Ruud presets; FJTest1 and FJTest2 use 5,
            ' and the remaining presets keep the Defaults value.
            set1.FlushTime = 50
            set1.triggerlevelOffset = -2.820363128
            set1.triggerlevelConstant = 1.067458101
            set1.setHasPic(True)
            ' Every PIC flag below, including CytoSelector and its tray list, is written onto this
            ' new PICSettings instance.
            set1.PIC = New PICSettings
            set1.PIC.ConcentrationCounter = True
            set1.EnableHardwareConcentration = False
            set1.PIC.I2C = True
            set1.PIC.I2CAbsPressure = True
            set1.PIC.I2CDiffPressure = True
            set1.PIC.HallSensor = True
            set1.PIC.I2CPMTLevelControl = True
            set1.PIC.I2CSheathPump = True
            set1.PIC.I2CTemp_Sheath = True
            set1.PIC.I2CTemp_PMT = True
            set1.PIC.I2CTemp_Laser = True
            set1.PIC.I2CTemp_System = True
            set1.PIC.DefaultSheathSpeed = 65.1
            set1.PIC.I2CFTDIPowerSwitch = True
            set1.PIC.I2CSamplePump = True
            set1.hasDCSamplePump = True
            set1.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            ' CytoSelector is enabled only in this preset; Eijsden, DALDAVEL_TBA, FJTest3 and
            ' FJTest4 set it False, and the others leave it alone.
            set1.PIC.CytoSelector = True
            ' Nine trays are numbered 1 to 9 explicitly rather than by array position, and the
            ' fourth argument grows by 5 per tray from 10, so tray n gets 10 + 5(n - 1); for
            ' example, tray 9 gets 10 + 40 = 50. Tray 1's last argument is 50, while trays 2 to 9
            ' use 10. Adding a tray means extending this literal and continuing both sequences.
            set1.PIC.CytoSelectorSettings = New PIC.CytoSelector_settings(New CytoSelectorTray() _
                  {New CytoSelectorTray("Tray 1", 1, 0, 10, 5, 50),
                   New CytoSelectorTray("Tray 2", 2, 0, 15, 5, 10),
                   New CytoSelectorTray("Tray 3", 3, 0, 20, 5, 10),
                   New CytoSelectorTray("Tray 4", 4, 0, 25, 5, 10),
                   New CytoSelectorTray("Tray 5", 5, 0, 30, 5, 10),
                   New CytoSelectorTray("Tray 6", 6, 0, 35, 5, 10),
                   New CytoSelectorTray("Tray 7", 7, 0, 40, 5, 10),
                   New CytoSelectorTray("Tray 8", 8, 0, 45, 5, 10),
                   New CytoSelectorTray("Tray 9", 9, 0, 50, 5, 10)})
            set1.hasBypassPinchValve = True
            set1.hasExternalPinchValve = False
            set1.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            set1.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset) '' reset DSP - iif
            set1.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup) '' setup DSP    - iif
            ' This is the same six-argument IIFSettings overload as in Eijsden, again with
            ' channels(3) (SWS HS); only the second argument changes, to 8.53 from 6.02.
            set1.iif = New IIFSettings(set1.channels(3), 8.53, 0S, 16, 170496UI, -1)
            set1.iif.minimumRequiredDSPVersion = "20110223"
            set1.DSPRecognizeString = "USB Serial Port (COM"
            set1.DSPRS232FTDICode = "FTB3RPXL" 'DataElectronics FTDI code
            set1.DSPUseFTDICodeForRecognition = True
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.iif.CamPowerThroughUSB = True
            set1.hasImageAndFlow = True
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2018, 11, 14))
            Return set1
        End Function

        ''' <summary>
        ''' <para>Machine settings for 'DALDAVEL_TBA' (CS-XXXX-XX), cloned from LelystadII machine</para>
        ''' <para>
        '''     Fluorescence channels: High Gain (HS), Low Gain (LS)
        '''     <list type="bullet">
        '''         <item>Yellow: Hamamatsu 10721-210 APD</item>
        '''         <item>Orange: Hamamatsu 10724-MOD APD</item>
        '''         <item>Red: Hamamatsu 2383-20 PMT</item>
        '''     </list>
        ''' </para>
        ''' </summary>
        Public Function DALDAVEL_TBA() As SolraVikSetting
            ' Cloned from LelystadII but with a rearranged channel layout, no CytoSelector, an
            ' external trigger and the sixteen-argument IIFSettings overload.
            Dim set1 = Defaults(ElectronicType.Ruud)
            set1.name = "DALDAVEL_TBA"
            set1.SerialNumber = DALDAVEL_TBA_SerNr
            set1.HardwareNr = DALDAVEL_TBA_HardwareNr
            set1.SampleCorespeed = 2.2

            ' Index 4 now holds SWS LS (136S) and index 9 holds FL Yellow HS (146S), the reverse
            ' of Eijsden and LelystadII. The integer after True becomes 7 for SWS LS and 8 for FL
            ' Yellow LS, instead of 8 and 1 there. The channels(3) argument to IIFSettings below
            ' still gets SWS HS only because index 3 is unchanged.
            set1.channels = {New channel("Trigger1", 0S, Color.Gray, False, False),
                             New channel("FWS L", 130S, Color.Black, True, False),
                             New channel("FWS R", 132S, Color.Black, True, False),
                             New channel("SWS HS", 134S, Color.Blue, True, 3, 0, 110, True),
                             New channel("SWS LS", 136S, Color.DarkBlue, True, 7, 0, 110, False),
                             New channel("FL Orange HS", 138S, Color.Orange, True, 5, 0, 110, True),
                             New channel("FL Red HS", 140S, Color.DarkRed, True, 6, 0, 120, True),
                             New channel("DSP", 0S, Color.Gray, False, False),
                             New channel("Trigger2", 0S, Color.Gray, False, False),
                             New channel("FL Yellow HS", 146S, Color.YellowGreen, True, 4, 0, 110, True),
                             New channel("FL Yellow LS", 148S, Color.Yellow, True, 8, 0, 110, False),
                             New channel("FL Red LS", 150S, Color.Red, True, 2, 0, 110, False)}
            set1.hasSeperateHighLowPMTs = True
            set1.hasCurvature = True
            ' Here position 0 is 0 in every row and position 6 carries real levels (50, 37, 60),
            ' the opposite of Eijsden and LelystadII; the largest value, 110, still fits a Byte.
            set1.CytoUSBSettings.setPMTLevelPresets(
                New Byte() {0, 60, 50, 60, 60, 75, 50, 60}, ' auto
                New Byte() {0, 86, 56, 108, 95, 98, 37, 83}, ' low
                New Byte() {0, 90, 66, 110, 100, 100, 60, 90}) ' high
            set1.hasVref = True
            set1.LaserWarmingUpTime = 120
            set1.triggerlevelOffset = -4.640782123
            set1.triggerlevelConstant = 1.066289846

            ' The three offsets are set explicitly to 0 rather than left to Defaults, so this
            ' preset's result does not depend on the baseline's values for them; FJTest3 and
            ' FJTest4 do the same.
            set1.OffsetInternalTemperature = 0
            set1.OffsetInternalVoltage = 0
            set1.OffsetPressure = 0

            set1.setHasPic(True)
            set1.PIC = New PICSettings
            set1.PIC.ConcentrationCounter = True
            set1.EnableHardwareConcentration = False
            set1.PIC.I2C = True
            set1.PIC.I2CAbsPressure = True
            set1.PIC.I2CDiffPressure = True
            set1.PIC.HallSensor = True
            set1.PIC.I2CPMTLevelControl = True
            set1.PIC.I2CSheathPump = True
            set1.PIC.I2CTemp_Sheath = True
            set1.PIC.I2CTemp_PMT = True
            set1.PIC.I2CTemp_Laser = True
            set1.PIC.I2CTemp_System = True
            set1.PIC.DefaultSheathSpeed = 66.7
            set1.PIC.I2CSamplePump = True
            set1.PIC.I2CFTDIPowerSwitch = True
            ' I2CExtPressure is set explicitly False in this preset and in FJTest3 and FJTest4;
            ' the others leave it at its PICSettings value.
            set1.PIC.I2CExtPressure = False
            set1.hasDCSamplePump = True
            set1.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)

            set1.PIC.CytoSelector = False
            set1.hasBypassPinchValve = True
            set1.hasExternalPinchValve = False
            ' Ext trigger settings
            set1.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            set1.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset) '' reset DSP - iif
            set1.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup) '' setup DSP    - iif
            ' Output 7 becomes the external trigger LED, and ExternalTriggerFeedbackLed on the
            ' next line holds the same index, 7. Rimouski pairs them the same way, so moving the
            ' LED to another output means changing both values together.
            set1.digitalOutputs(7).Configure("External Triggerled", False, digitalOutput.DI_Type.ExternalTriggerLed)
            set1.ExternalTriggerFeedbackLed = 7
            ' The external trigger is enabled in pulse mode here, whereas Rimouski configures the
            ' LED output but sets HasExternalTrigger False.
            set1.HasExternalTrigger = True
            set1.ExternalTriggerIsPulse = True
            set1.hasSubmode = False
            ' sensor instead of power switch
            set1.hasWaterDetectionSensor = False
            ' The connection is set to PICDirect even though both sensor flags are off. FJTest3
            ' and FJTest4 use the same connection with hasWaterDetectionSensor and PIC.WaterSensor
            ' both True.
            set1.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            set1.PIC.WaterSensor = False

            ' This sixteen-argument overload takes the channel as its twelfth argument
            ' (channels(3), SWS HS). 960S + 64S is evaluated as Short, giving 1024, next to 1280S,
            ' and the last argument 115200 * 2 * 2 is Integer arithmetic giving 460800, the same
            ' as Rimouski. The leading 12S, 4S and the value 0.41875F differ from the 0S, 0S and
            ' 0.67F used by every other caller of this overload.
            set1.iif = New IIFSettings(12S, 4S, 0S, 0S, 1280S, 960S + 64S, True, False, 0S, True, True,
                                       set1.channels(3), True, 170496UI, 0.41875F, 115200 * 2 * 2)
            set1.iif.minimumRequiredDSPVersion = "20110223"
            set1.DSPRecognizeString = "USB Serial Port (COM"
            set1.DSPRS232FTDICode = "FTFBXH48" 'DataElectronics FTDI
            set1.DSPUseFTDICodeForRecognition = True
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.iif.CamPowerThroughUSB = True
            set1.hasImageAndFlow = True
            ' Version info
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2016, 8, 29))
            Return set1
        End Function

        ''' <summary>
        ''' <para>Machine settings for 'FJTest1' (XX-XXXX-XX), </para>
        ''' <para>
        '''     RED PLATED PRO WITH HOWLAND CIRCUIT Dataelectronics
        ''' PRO_parts:
        '''- no grabber endstage
        '''- Bypass power switch arround saphire
        '''- No Endstage Grabber, diodes hardwired = wrong setting (always on)
        '''- laser on/off pic controlled
        '''- no 12 volt supply for T2088.
        '''- laser power through AD4 exceeds 2.5V in Ports.Close command (-< Always on.
        ''' NOTES:
        ''' ERROR_2:  SWS r-l TIME DIFFERENCE IS 10nS
        ''' ERROR_3: FL Red (digital/switch pp132/bit3)
        ''' ERROR_4: FL Orange (digital/switch pp138/bit5)  increase in output voltage ,decrease in shortpluse width
        ''' ERROR_5: FL Yello (digital/switch pp134/bit6)   increase in output voltage ,decrease in shortpluse width
        ''' ERROR6 ,8,10 exclude fl_orange_hs from drawing,    
        '''     </para>
        ''' </summary>
        Public Function FJTest1() As SolraVikSetting
            ' This preset is built on V10 electronics, unlike Eijsden, LelystadII, DALDAVEL_TBA
            ' and Rimouski, which use Ruud.
            Dim set1 = Defaults(ElectronicType.V10)
            ' Switches to the V10 baseline, and this and the next three presets all set
            ' hasFJDataElectronics, which no Ruud preset does.
            set1.name = "FJTest1"
            'On dataelectronics hardware 130704
            ReDim set1.channels(11)
            ' ReDim set1.channels(11) above makes twelve entries, indices 0 to 11, and drops the
            ' previous contents because Preserve is absent, so every index is filled here. Each
            ' entry uses the six-argument overload with consecutive shorts 128S to 139S and the
            ' same 1 and True.
            set1.channels(0) = New channel("FWS", 128S, Color.Black, True, 1, True)
            set1.channels(1) = New channel("SWS", 129S, Color.Blue, True, 1, True) 'check types.
            set1.channels(2) = New channel("FL Yellow HS", 130S, Color.GreenYellow, True, 1, True)
            set1.channels(3) = New channel("FL Orange HS", 131S, Color.Orange, True, 1, True)
            set1.channels(4) = New channel("FL Red HS", 132S, Color.Red, True, 1, True)
            set1.channels(5) = New channel("FL Yellow LS", 133S, Color.GreenYellow, True, 1, True)
            set1.channels(6) = New channel("FL Orange LS", 134S, Color.Orange, True, 1, True)
            set1.channels(7) = New channel("FL Red LS", 135S, Color.Red, True, 1, True)
            set1.channels(8) = New channel("FL Red2 HS", 136S, Color.Red, True, 1, True)
            set1.channels(9) = New channel("FL Yellow2 LS", 137S, Color.GreenYellow, True, 1, True)
            set1.channels(10) = New channel("FL Orange2 LS", 138S, Color.Orange, True, 1, True)
            set1.channels(11) = New channel("FL Red2 LS", 139S, Color.Red, True, 1, True)
            set1.SerialNumber = FJTest1_SerNr
            set1.HardwareNr = FJTest1_HardwareNr
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2015, 3, 3))
            ' This preset enables I2CFJDataElectronics, PICIIF and Powerboard on the new
            ' PICSettings, but none of the separate pressure or temperature flags that the Ruud
            ' presets switch on.
            set1.setHasPic(True)
            set1.PIC = New PICSettings
            set1.PIC.ConcentrationCounter = False
            set1.EnableHardwareConcentration = False
            set1.PIC.I2CFJDataElectronics = True
            set1.PIC.PICIIF = True
            set1.PIC.Powerboard = True
            set1.PIC.I2CSamplePump = True 'Use dataelectronics pinchvalve
            set1.hasImageAndFlow = True
            ' The channel argument is Nothing and the Boolean after it is False, where
            ' DALDAVEL_TBA and Rimouski pass channels(3) and True; the last argument is -1 instead
            ' of their 460800.
            set1.iif = New IIFSettings(0S, 0S, 0S, 0S, 1280S, 960S + 64S, True, False, 0S, True, True,
                                       Nothing, False, 170496UI, 0.67F, -1)
            set1.iif.minimumRequiredDSPVersion = "nope"
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.DSPUseFTDICodeForRecognition = False '' not working
            set1.iif.CamPowerThroughUSB = True
            set1.hasFJDataElectronics = True
            set1.FlushTime = 5 'was 50 (130409)
            set1.LaserWarmingUpTime = 5 'was 120 disabled for testing
            set1.EnableWarmingUp = False 'was true disabled for testing
            ' In Visual Basic the / operator yields a Double, so 1 / 8 stores 0.125 rather than an
            ' integer 0.
            set1.triggerlevelConstant = 1 / 8
            Return set1
        End Function

        ''' <summary>
        ''' <para>Machine settings for 'FJTest2' (XX-XXXX-XX), </para>
        ''' <para>
        '''     CIRCULAR GATE PLATED PERFORMANCE
        '''     </para>
        ''' </summary>
        Public Function FJTest2() As SolraVikSetting
            ' Built the same way as FJTest1, but ReDim set1.channels(2) makes only three entries,
            ' indices 0 to 2.
            Dim set1 = Defaults(ElectronicType.V10)
            set1.name = "FJTest2"
            'On dataelectronics hardware 130704
            ReDim set1.channels(2)
            set1.channels(0) = New channel("FWS", 128S, Color.Black, True, 1, True)
            set1.channels(1) = New channel("SWS", 129S, Color.Blue, True, 1, True) 'check types.
            ' The shorts run 128S to 130S here, so FL Red HS takes 130S, the value FJTest1 gives
            ' FL Yellow HS.
            set1.channels(2) = New channel("FL Red HS", 130S, Color.Red, True, 1, True)

            set1.SerialNumber = FJTest2_SerNr
            set1.HardwareNr = FJTest2_HardwareNr
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2014, 11, 24))

            ' Everything from here to the Return repeats FJTest1 line for line apart from the
            ' release stamp, so a change to the shared values has to be made in both functions.
            set1.setHasPic(True)
            set1.PIC = New PICSettings
            set1.PIC.ConcentrationCounter = False
            set1.EnableHardwareConcentration = False
            set1.PIC.I2CFJDataElectronics = True
            set1.PIC.PICIIF = True
            set1.PIC.Powerboard = True
            set1.PIC.I2CSamplePump = True 'Use dataelectronics pinchvalve
            set1.hasImageAndFlow = True
            set1.iif = New IIFSettings(0S, 0S, 0S, 0S, 1280S, 960S + 64S, True, False, 0S, True, True,
                                       Nothing, False, 170496UI, 0.67F, -1)

            set1.iif.minimumRequiredDSPVersion = "nope"
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.DSPUseFTDICodeForRecognition = False '' not working
            set1.iif.CamPowerThroughUSB = True
            set1.hasFJDataElectronics = True

            set1.FlushTime = 5 'was 50 (130409)
            set1.LaserWarmingUpTime = 5 'was 120 disabled for testing
            set1.EnableWarmingUp = False 'was true disabled for testing
            set1.triggerlevelConstant = 1 / 8
            Return set1
        End Function

        ''' <summary>
        ''' <para>Machine settings for 'FJTest3' (XX-XXXX-XX), </para>
        ''' <para>
        ''' </para>
        ''' </summary>
        Public Function FJTest3() As SolraVikSetting
            ' V10 baseline again, but this preset assigns an array literal instead of using ReDim
            ' and uses channel overloads that take no short argument.
            Dim set1 = Defaults(ElectronicType.V10)
            set1.name = "FJTest3"
            'CHANGES PLATIC PRO WITH FISH LENSES
            set1.SerialNumber = FJTest3_SerNr
            set1.HardwareNr = FJTest3_HardwareNr

            'Offsets
            set1.OffsetInternalTemperature = 0
            ' These zero offsets, like those in DALDAVEL_TBA, keep the result independent of the
            ' Defaults values.
            set1.OffsetInternalVoltage = 0
            set1.OffsetPressure = 0

            'Laser
            set1.SampleCorespeed = 2.2 'See PIC_pressure_v26.m script
            'laser cor.speed 3.5m/s (5.5m/s DATAELECTRONICS)
            'Ch 1A&B
            set1.channels = {New channel("FWS L", Color.Black), _
                             New channel("FWS R", Color.Black), _
                             New channel("SWS", Color.Blue, 7, 0, 110), _
                             New channel("Fl Red", Color.Red, 8, 0, 120), _
                             New channel("dummy red 2", Color.Green, 8, 0, 120), _
                             New channel("dummy red 3", Color.Red, 8, 0, 120), _
                             New channel("dummy red 4", Color.GreenYellow, 8, 0, 120), _
                             New channel("dummy red 5", Color.DarkRed, 8, 0, 120)}
            ' The eight channels above use the (name, colour) overload for FWS L and FWS R and a
            ' (name, colour, integer, integer, integer) overload for the rest. The four dummy
            ' entries repeat Fl Red's 8, 0, 120 and differ only in name and colour.
            set1.hasCurvature = True
            set1.hasExternalBatterie = False
            set1.triggerlevelOffset = 0
            set1.triggerlevelConstant = 1
            ' This later assignment is the one left in place: 1 / 8 is Double division, giving
            ' 0.125.
            set1.triggerlevelConstant = 1 / 8

            ' This PIC block combines the individual I2C sensor flags used by the Ruud presets
            ' with the I2CFJDataElectronics, Powerboard and PICIIF flags of FJTest1 and FJTest2.
            set1.setHasPic(True)
            set1.PIC = New PICSettings
            set1.PIC.ConcentrationCounter = True
            set1.EnableHardwareConcentration = False
            set1.hasFJDataElectronics = True
            set1.PIC.I2C = True
            set1.PIC.I2CFJDataElectronics = True
            set1.PIC.Powerboard = True
            set1.PIC.PICIIF = True
            set1.PIC.I2CAbsPressure = True
            set1.PIC.I2CDiffPressure = True
            set1.PIC.HallSensor = True ' Where is this? Not present on powerboard
            set1.PIC.I2CPMTLevelControl = True
            set1.PIC.I2CSheathPump = True
            set1.PIC.I2CTemp_Sheath = True
            set1.PIC.I2CTemp_PMT = True 'Not present on V10 hardware
            set1.PIC.I2CTemp_Laser = True
            set1.PIC.I2CTemp_System = True

            set1.PIC.DefaultSheathSpeed = 69
            set1.PIC.I2CSamplePump = True

            set1.PIC.I2CFTDIPowerSwitch = False 'Volt/Current can be monitored, but not switched by PIC.
            set1.PIC.I2CExtPressure = False
            ' Samplepump
            set1.hasDCSamplePump = True
            set1.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)
            set1.PIC.CytoSelector = False
            ' PinchValves
            set1.hasBypassPinchValve = True
            ' Output 0 is set field by field rather than through Configure and stays hidden, while
            ' output 1, the external pinch valve, is made visible.
            set1.digitalOutputs(0).name = "Bypass PinchValve"
            set1.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            set1.digitalOutputs(0).Visible = False

            set1.hasBypassPinchValve = True
            set1.digitalOutputs(1).name = "External PinchValve"
            set1.digitalOutputs(1).type = digitalOutput.DI_Type.ExternalPinchValve
            set1.digitalOutputs(1).Visible = True
            set1.hasExternalPinchValve = True
            set1.hasVref = True
            set1.hasSubmode = True
            'water Sensor
            set1.hasWaterDetectionSensor = True
            ' Water detection is switched on in both places it is recorded,
            ' hasWaterDetectionSensor on the settings and WaterSensor on the PIC, with the
            ' PICDirect connection.
            set1.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            set1.PIC.WaterSensor = True
            set1.hasImageAndFlow = True
            ' This uses the same IIFSettings arguments as FJTest1 and FJTest2, with Nothing as the
            ' channel.
            set1.iif = New IIFSettings(0S, 0S, 0S, 0S, 1280S, 960S + 64S, True, False, 0S, True, True,
                                       Nothing, False, 170496UI, 0.67F, -1)
            set1.iif.minimumRequiredDSPVersion = "nope"
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.DSPUseFTDICodeForRecognition = False '' not working
            set1.iif.CamPowerThroughUSB = True

            set1.LaserWarmingUpTime = 120
            ' The rows are auto, low and high as elsewhere. Position 0 is 0 in each row, and every
            ' other position rises from row to row; for example, position 1 goes 65, 70, 74.
            set1.CytoUSBSettings.setPMTLevelPresets( _
                 New Byte() {0, 65, 80, 80, 80, 90, 55, 90}, _
                 New Byte() {0, 70, 90, 90, 90, 100, 60, 100}, _
                 New Byte() {0, 74, 100, 100, 100, 110, 65, 110})
            ' Version info
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2015, 12, 8))

            Return set1
        End Function

        ''' <summary>
        ''' <para>Machine settings for 'FJTest4' (XX-XXXX-XX), </para>
        ''' <para>
        ''' </para>
        ''' </summary>
        Public Function FJTest4() As SolraVikSetting
            ' Same layout as FJTest3 but with ten channels. This function neither calls setHasPic
            ' nor creates a new PICSettings, so the PIC flags below are written onto the PIC
            ' object Defaults supplied.
            Dim set1 = Defaults(ElectronicType.V10)
            set1.name = "FJTest4"
            'CHANGES PLATIC PRO WITH FISH LENSES
            set1.SerialNumber = FJTest4_SerNr
            set1.HardwareNr = FJTest4_HardwareNr
            'Offsets
            set1.OffsetInternalTemperature = 0
            set1.OffsetInternalVoltage = 0
            set1.OffsetPressure = 0
            'Laser
            set1.SampleCorespeed = 2.2


            'Ch 1A&B
            set1.channels = {New channel("FWS L", Color.Black), _
                             New channel("FWS R", Color.Black), _
                             New channel("SWS", Color.Blue, 2, 0, 110), _
                             New channel("Fl Yellow", Color.Yellow, 3, 0, 110), _
                             New channel("Fl Orange", Color.Orange, 8, 0, 120), _
                             New channel("Fl Red", Color.Red, 7, 0, 110), _
                             New channel("SWS 2A", Color.BlueViolet, 5, 0, 110), _
                             New channel("SWS 2B", Color.DarkBlue, 6, 0, 110), _
                             New channel("SocketOnly", Color.Beige, 4, 0, 110), _
                             New channel("GrabberOnly", Color.LightCoral, 1, 0, 110)}
            ' FWS L and FWS R use the two-argument overload. The other eight channels each take a
            ' distinct integer from 1 to 8, and only Fl Orange uses 120 instead of 110.
            set1.hasCurvature = True
            set1.hasExternalBatterie = False
            ' Position 0 is 0 in every row, positions 1, 4 and 5 share one value, positions 2, 3
            ' and 6 share another, and position 7 sits 5 above the second group. For example, the
            ' auto row has 55, 75 and 80.
            set1.CytoUSBSettings.setPMTLevelPresets(
                 New Byte() {0, 55, 75, 75, 55, 55, 75, 80}, _
                 New Byte() {0, 60, 85, 85, 60, 60, 85, 90}, _
                 New Byte() {0, 65, 95, 95, 65, 65, 95, 100})
            set1.triggerlevelOffset = 0
            set1.triggerlevelConstant = 1
            ' Only this last assignment survives, giving the Double 0.125.
            set1.triggerlevelConstant = 1 / 8

            set1.PIC.ConcentrationCounter = True
            set1.EnableHardwareConcentration = False
            set1.hasFJDataElectronics = True
            set1.PIC.I2C = True
            set1.PIC.I2CFJDataElectronics = True
            set1.PIC.Powerboard = True
            set1.PIC.PICIIF = True
            set1.PIC.I2CAbsPressure = True
            set1.PIC.I2CDiffPressure = True
            set1.PIC.HallSensor = True  'Where is this? Not present on V10
            set1.PIC.I2CPMTLevelControl = True
            set1.PIC.I2CSheathPump = True
            set1.PIC.I2CTemp_Sheath = True
            set1.PIC.I2CTemp_PMT = True 'Not present on V10 hardware
            set1.PIC.I2CTemp_Laser = True
            set1.PIC.I2CTemp_System = True
            set1.PIC.DefaultSheathSpeed = 70.6

            set1.PIC.I2CSamplePump = True
            set1.PIC.I2CFTDIPowerSwitch = False 'Volt/Current can be monitored, but not switched by PIC.
            set1.PIC.I2CExtPressure = False
            ' FlowThroughPressureSensors is set only in this preset.
            set1.PIC.FlowThroughPressureSensors = True
            ' Samplepump
            set1.hasDCSamplePump = True
            set1.DCSamplePump = New DCSamplePump(0.1, New Date(1990, 1, 1), 0.00007)
            set1.PIC.CytoSelector = False
            ' PinchValves
            set1.hasBypassPinchValve = True
            set1.digitalOutputs(0).name = "Bypass PinchValve"
            set1.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            set1.digitalOutputs(0).Visible = False

            set1.hasBypassPinchValve = True
            set1.digitalOutputs(1).name = "External PinchValve"
            set1.digitalOutputs(1).type = digitalOutput.DI_Type.ExternalPinchValve
            set1.digitalOutputs(1).Visible = True
            set1.hasExternalPinchValve = True
            set1.hasVref = True
            set1.hasSubmode = True
            'water Sensor
            set1.hasWaterDetectionSensor = True
            set1.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            set1.PIC.WaterSensor = True
            set1.hasImageAndFlow = True
            ' This six-argument overload gets Nothing as the channel and 12 as the last argument,
            ' where Eijsden and LelystadII pass channels(3) and -1. No DSP version, handshake or
            ' camera power property is set on it afterwards.
            set1.iif = New IIFSettings(Nothing, 7.2, 0S, 16, 170496UI, 12)
            set1.LaserWarmingUpTime = 120
            ' Version info
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2019, 1, 3))

            Return set1
        End Function

        ''' <summary>
        ''' Ruud-based preset that fills its seven channels and its digital outputs field by field.
        ''' It sets no PMT level presets, trigger calibration, sample pump or sheath speed, so those
        ''' come from Defaults.
        ''' </summary>
        Public Function Rimouski() As SolraVikSetting
            Dim set1 = Defaults(ElectronicType.Ruud)
            set1.name = "Rimouski"
            'Rimouski is the oldest machine. It's considered a prototype
            ReDim set1.channels(6)
            ' ReDim set1.channels(6) above gives indices 0 to 6, and each is assigned below. The
            ' shorts 130S to 140S match the first seven positions of the Eijsden layout, while SWS
            ' takes integer 1 and the three fluorescence channels share 2.
            set1.channels(0) = New channel("Trigger1", 0S, Color.Gray, False, False)
            'Checked 1 apr 09
            set1.channels(1) = New channel("FWS L", 130S, Color.Black, True, False)
            'Checked 1 apr 09
            set1.channels(2) = New channel("FWS R", 132S, Color.Black, True, False)
            'Checked 1 apr 09
            set1.channels(3) = New channel("SWS", 134S, Color.Blue, True, 1, True)
            'Checked 1 apr 09
            set1.channels(4) = New channel("FL Yellow", 136S, Color.Yellow, True, 2, True)
            'Checked 1 apr 09
            set1.channels(5) = New channel("FL Orange", 138S, Color.Orange, True, 2, True)
            'Checked 1 apr 09
            set1.channels(6) = New channel("FL Red", 140S, Color.Red, True, 2, True)

            ' Output 0 is the hidden bypass valve, configured by direct field writes instead of
            ' Configure.
            set1.digitalOutputs(0).name = "Bypass PinchValve"
            set1.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            set1.digitalOutputs(0).Visible = False
            set1.hasBypassPinchValve = True
            ' Outputs 1 and 2 are visible ChannelHighLow switches placed 16 units apart, at (315,
            ' 10) and (315, 26); this preset alone positions outputs explicitly.
            set1.digitalOutputs(1).name = "SWS low"
            set1.digitalOutputs(1).location = New Point(315, 10)
            set1.digitalOutputs(1).Visible = True
            set1.digitalOutputs(1).type = digitalOutput.DI_Type.ChannelHighLow
            set1.digitalOutputs(2).name = "Yellow, Orange, Red-low"
            set1.digitalOutputs(2).location = New Point(315, 26)
            set1.digitalOutputs(2).Visible = True
            set1.digitalOutputs(2).type = digitalOutput.DI_Type.ChannelHighLow
            ' Output 7 is the trigger LED, and ExternalTriggerFeedbackLed below points at the same
            ' index, while HasExternalTrigger is set False further down.
            set1.digitalOutputs(7).name = "External Triggerled"
            set1.digitalOutputs(7).type = digitalOutput.DI_Type.ExternalTriggerLed
            set1.ExternalTriggerFeedbackLed = 7
            set1.SerialNumber = Rimouski_SerNr
            set1.HardwareNr = Rimouski_HardwareNr
            set1.hasCurvature = True
            set1.hasExternalSupply = True
            set1.hasPressureSensor = True
            set1.hasBypassPinchValve = True
            set1.hasWaterDetectionSensor = True
            set1.DisableResetDSP = False
            set1.hasSubmode = True
            set1.HasExternalTrigger = False
            set1.hasImageAndFlow = True 'Since september 2008
            ' Assign digital outputs (use 0-3 and 4-7)
            set1.digitalOutputs(6).name = "DSP setup"
            set1.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            set1.digitalOutputs(5).name = "DSP reset"
            set1.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset
            ' Same sixteen-argument overload as DALDAVEL_TBA, with channels(3) here being the
            ' single SWS channel. The last argument 115200 * 2 * 2 = 460800 matches DALDAVEL_TBA,
            ' while the leading 0S, 0S and 0.67F replace its 12S, 4S and 0.41875F.
            set1.iif = New IIFSettings(0S, 0S, 0S, 0S, 1280S, 960S + 64S, True, False, 0S, True, True,
                                       set1.channels(3), True, 170496UI, 0.67F, 115200 * 2 * 2)
            set1.iif.minimumRequiredDSPVersion = "20110223"
            set1.DSPRecognizeString = "USB Serial Port (COM"
            set1.DSPRS232FTDICode = "FTE4I3IL" 'DataElectronics FTDI code
            set1.iif.RS232Handshaking = System.IO.Ports.Handshake.RequestToSend
            set1.DSPUseFTDICodeForRecognition = True
            ' Version info
            set1.machineConfigurationRelease = New Serializing.VersionTrackableClass(New DateTime(2011, 7, 3))

            ' The PIC block comes last in this preset, after the IIF settings, and setHasPic(True)
            ' runs before the new PICSettings is assigned.
            set1.setHasPic(True)
            set1.PIC = New PICSettings
            set1.PIC.ConcentrationCounter = False
            set1.PIC.I2CTemp_Sheath = True
            ' With I2C off, the pressure and Hall sensor flags are cleared too, while
            ' I2CTemp_Sheath above stays True; ConcentrationCounter is off, as in FJTest1 and
            ' FJTest2.
            set1.PIC.I2C = False 'Rimouski didn't offer any I2C, earlier
            set1.PIC.I2CAbsPressure = False
            set1.PIC.I2CDiffPressure = False
            set1.PIC.HallSensor = False
            Return set1
        End Function
    End Module
End Namespace
