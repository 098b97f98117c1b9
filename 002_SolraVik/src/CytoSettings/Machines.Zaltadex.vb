Option Explicit On
Option Strict On

Imports log4net
Imports System.IO.Ports
Imports SolraVik.Calibration.SamplePump
Imports SolraVik.Serializing.Serializing

Namespace CytoSettings

	Partial Public Module Machines

		''' <summary>
		''' Zaltadex copies these two public constants into SerialNumber and HardwareNr, so changing
		''' a value here changes what the preset reports. Other code can also read the constants
		''' without building the whole preset.
		''' </summary>
		Public Const Zaltadex_SerNr As String = "CS-2014-64"
		Public Const Zaltadex_HardwareNr As String = "FTXONYL2A"

		''' <summary>
		''' Preset for Zaltadex. It starts from the Ruud electronics defaults and overrides fields
		''' one by one. Any field not assigned here keeps the value Defaults gave it, so removing a
		''' line falls back to that default without any error. This is the only preset in the module
		''' with imaging off, so it sets neither the DSP outputs nor DSP port recognition.
		''' </summary>
		Public Function Zaltadex() As SolraVikSetting
			Dim zaltadexSetting = Defaults(Machines.ElectronicType.Ruud)
			zaltadexSetting.name = "Zaltadex"
			zaltadexSetting.SerialNumber = Machines.Zaltadex_SerNr
			zaltadexSetting.HardwareNr = Machines.Zaltadex_HardwareNr
			' SampleCorespeed is 2.2 in every preset here.
			zaltadexSetting.SampleCorespeed = 2.2
			' Trigger1 takes 0 as its numeric argument. The six measured channels after it step by
			' 2, from 130 to 140. The fifth argument of the seven-argument form differs between
			' presets for the same channel name, so copy it per machine rather than per name.
			zaltadexSetting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
													 New channel("FWS R", 130, Drawing.Color.Black), _
													 New channel("FWS L", 132, Drawing.Color.Black), _
													 New channel("SWS", 134, Drawing.Color.Blue, True, 3, 0, 110), _
													 New channel("FL Yellow", 136, Drawing.Color.GreenYellow, True, 4, 0, 110), _
													 New channel("FL Orange", 138, Drawing.Color.Orange, True, 5, 0, 110), _
													 New channel("FL Red", 140, Drawing.Color.Red, True, 6, 0, 120)}
			' hasCurvature is set True in every preset here.
			zaltadexSetting.hasCurvature = True
			' Trigger calibration pair measured on this instrument. Offset and constant differ on
			' every machine here, so set them together and never copy them from another preset.
			zaltadexSetting.triggerlevelOffset = -3.353100559
			' Across the presets here the offset is always negative and the constant is slightly
			' above 1. On this machine they are -3.3531 and 1.0624, against -4.5681 and 1.0707 on
			' Obrobex.
			zaltadexSetting.triggerlevelConstant = 1.06241373566

			' Every preset here calls setHasPic(True) directly before assigning a fresh
			' PICSettings. Keep the two lines together and in that order when copying this block.
			zaltadexSetting.setHasPic(True)
			' A fresh PICSettings replaces whatever object PIC held, so every PIC flag must be set
			' after this line. Flags assigned to PIC before it would be lost with the old object.
			zaltadexSetting.PIC = New PICSettings
			' ConcentrationCounter is turned on in every preset here.
			zaltadexSetting.PIC.ConcentrationCounter = True
			' This flag belongs to the setting itself, not to PIC. It stays off while the PIC
			' concentration counter is on, in every preset here.
			zaltadexSetting.EnableHardwareConcentration = False
			' The I2C flag and every I2C* flag in this block are turned on, except I2CExtPressure.
			' Bar-Dordeza is the only preset here that turns that one on.
			zaltadexSetting.PIC.I2C = True
			zaltadexSetting.PIC.I2CAbsPressure = True
			zaltadexSetting.PIC.I2CDiffPressure = True
			' HallSensor is turned on in every preset here. The PIC flags appear in a slightly
			' different order from preset to preset, but each one is a plain assignment.
			zaltadexSetting.PIC.HallSensor = True
			zaltadexSetting.PIC.I2CPMTLevelControl = True
			zaltadexSetting.PIC.I2CSheathPump = True
			zaltadexSetting.PIC.I2CTemp_Sheath = True
			zaltadexSetting.PIC.I2CTemp_PMT = True
			zaltadexSetting.PIC.I2CTemp_Laser = True
			zaltadexSetting.PIC.I2CSamplePump = True
			zaltadexSetting.PIC.I2CTemp_System = True
			zaltadexSetting.PIC.I2CFTDIPowerSwitch = True
			' The sheath speed is tuned per machine. It is 67.8 here and on LORDETEC I, 69.4 on
			' Obrobex, 71.4 on Bar-Dordeza, 69 on ALTEREL II and LORDETEC II, 67.5 on Cysaza and
			' 68.6 on Renbevik.
			zaltadexSetting.PIC.DefaultSheathSpeed = 67.8
			' This flag is set False explicitly instead of being left to the value the new
			' PICSettings starts with.
			zaltadexSetting.PIC.I2CExtPressure = False

			' Every preset here sets hasDCSamplePump True and assigns a DCSamplePump object,
			' always as a pair.
			zaltadexSetting.hasDCSamplePump = True
			' Every preset in this module passes the same sample pump arguments.
			zaltadexSetting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)

			' hasBypassPinchValve is True in every preset here, and output 0 is given the
			' PinchValveBypass type in each of them.
			zaltadexSetting.hasBypassPinchValve = True
			' Output 0 carries the bypass valve on every machine here, matching
			' hasBypassPinchValve above.
			zaltadexSetting.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)

			' hasVref is True in every preset here.
			zaltadexSetting.hasVref = True

			' The other presets pair a True value here with a new IIFSettings. Setting this flag
			' True without also building iif would leave iif Nothing while the flag claims
			' imaging.
			zaltadexSetting.hasImageAndFlow = False
			' With imaging off, iif is left Nothing. Assigning any iif property later in this
			' function would throw a NullReferenceException.
			zaltadexSetting.iif = Nothing

			' The warm-up time is 100 on Zaltadex, Obrobex and Cysaza and 120 on every other
			' preset here. The unit is not stated in this code.
			zaltadexSetting.LaserWarmingUpTime = 100
			' FlushTime is assigned only in Zaltadex, Obrobex and Cysaza. Bar-Dordeza, ALTEREL II,
			' Renbevik and the LORDETEC presets keep the Defaults value.
			zaltadexSetting.FlushTime = 50
			' Here only the temperature offset is zeroed. Bar-Dordeza, ALTEREL II and Renbevik
			' also zero OffsetInternalVoltage and OffsetPressure, and LORDETEC_Base sets none of
			' the three.
			zaltadexSetting.OffsetInternalTemperature = 0

			' Three presets of Byte values, so each entry must stay within 0 to 255 or the literal
			' will not compile. Arrays have six entries on the seven-channel machines and seven on
			' the ten-channel ones. In every preset here, each position rises or stays level from
			' the first array to the third.
			zaltadexSetting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 50, 60, 60, 75}, _
												   New Byte() {0, 0, 60, 70, 70, 85}, _
												   New Byte() {0, 0, 66, 80, 80, 100})


			' isShallowSub is set False explicitly here. Bar-Dordeza, ALTEREL II and Renbevik
			' never assign it, so they keep whatever Defaults gave.
			zaltadexSetting.isShallowSub = False
			zaltadexSetting.hasSubmode = False
			zaltadexSetting.PIC.WaterSensor = False
			zaltadexSetting.hasWaterDetectionSensor = False
			' The connection is set even though no water sensor is fitted. hasWaterDetectionSensor
			' and PIC.WaterSensor are kept equal in every preset here.
			zaltadexSetting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
			' hasPressureSensor is assigned only in Zaltadex, Obrobex and Cysaza. Every other
			' preset keeps the Defaults value, including Bar-Dordeza, which turns on
			' PIC.I2CExtPressure.
			zaltadexSetting.hasPressureSensor = False

			' Each preset stamps its own date. Whichever assignment runs last before Return is the
			' one callers see, and LORDETEC II depends on this when it overrides the base's date.
			zaltadexSetting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2014, 10, 7))
			' The returned object is the one Defaults produced, with every override above applied
			' to it.
			Return zaltadexSetting
		End Function

		''' <summary>
		''' Obrobex uses the same seven-channel layout and channel arguments as Zaltadex. It differs
		''' by turning imaging on, with DSP outputs 5 and 6, an IIFSettings object and DSP port
		''' recognition by FTDI code.
		''' </summary>
		Public Function Obrobex() As SolraVikSetting
			Dim ObrobexSetting = Defaults(Machines.ElectronicType.Ruud)
			ObrobexSetting.name = "Obrobex"
			ObrobexSetting.SerialNumber = Machines.Obrobex_SerNr
			ObrobexSetting.HardwareNr = Machines.Obrobex_HardwareNr
			ObrobexSetting.SampleCorespeed = 2.2
			ObrobexSetting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
																									 New channel("FWS R", 130, Drawing.Color.Black), _
																									 New channel("FWS L", 132, Drawing.Color.Black), _
																									 New channel("SWS", 134, Drawing.Color.Blue, True, 3, 0, 110), _
																									 New channel("FL Yellow", 136, Drawing.Color.GreenYellow, True, 4, 0, 110), _
																									 New channel("FL Orange", 138, Drawing.Color.Orange, True, 5, 0, 110), _
																									 New channel("FL Red", 140, Drawing.Color.Red, True, 6, 0, 120)}

			ObrobexSetting.hasCurvature = True
			' This is the calibration pair for this machine only. Like the other presets, offset
			' and constant are assigned next to each other.
			ObrobexSetting.triggerlevelOffset = -4.56812849228
			ObrobexSetting.triggerlevelConstant = 1.07074761748


			ObrobexSetting.setHasPic(True)
			ObrobexSetting.PIC = New PICSettings
			ObrobexSetting.PIC.ConcentrationCounter = True
			ObrobexSetting.EnableHardwareConcentration = False
			ObrobexSetting.PIC.I2C = True
			ObrobexSetting.PIC.I2CAbsPressure = True
			ObrobexSetting.PIC.I2CDiffPressure = True
			ObrobexSetting.PIC.HallSensor = True
			ObrobexSetting.PIC.I2CPMTLevelControl = True
			ObrobexSetting.PIC.I2CSheathPump = True
			ObrobexSetting.PIC.I2CTemp_Sheath = True
			ObrobexSetting.PIC.I2CTemp_PMT = True
			ObrobexSetting.PIC.I2CTemp_Laser = True
			ObrobexSetting.PIC.I2CSamplePump = True
			ObrobexSetting.PIC.I2CTemp_System = True
			ObrobexSetting.PIC.I2CFTDIPowerSwitch = True
			' The sheath speed here is 69.4, which is higher than Zaltadex's 67.8 and lower than
			' Bar-Dordeza's 71.4.
			ObrobexSetting.PIC.DefaultSheathSpeed = 69.4
			ObrobexSetting.PIC.I2CExtPressure = False

			ObrobexSetting.hasDCSamplePump = True
			ObrobexSetting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)


			ObrobexSetting.hasBypassPinchValve = True
			' Bar-Dordeza sets the same output through name, type and Visible, with Visible False,
			' which matches the False passed to Configure here.
			ObrobexSetting.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
			' Outputs 5 and 6 drive DSP reset and setup on every imaging machine here. Zaltadex
			' has no imaging and leaves them at their defaults.
			ObrobexSetting.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
			' Outputs 2 to 4 are configured by no preset here, so they keep their Defaults state.
			' Output 7 is configured only by ALTEREL II.
			ObrobexSetting.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)


			ObrobexSetting.hasVref = True

            ' This flag is set before iif is built here, while Bar-Dordeza, ALTEREL II and
            ' Renbevik set it after. No shown line ties the flag to the constructor order.
            ObrobexSetting.hasImageAndFlow = True
            ' The constructor reads channels(3) at this point, so the channel array must already
            ' be assigned. In every preset here index 3 is SWS. Inserting or reordering a channel
            ' before it would pass a different channel to the camera settings.
            ObrobexSetting.iif = New IIFSettings(10S, 0S, 0S, 0S, 1280S, 1024S, True, False, 0S, True, True, _
                                                ObrobexSetting.channels(3), True, 170496UI, 0.42675158F, 460800)
			' iif properties must follow the constructor above. It replaces the iif object, so
			' values set earlier would be discarded.
			ObrobexSetting.iif.minimumRequiredDSPVersion = "20110223"
            ' CamPowerThroughUSB is True in every imaging preset here. Because it lives on iif, it
            ' has to come after the constructor.
            ObrobexSetting.iif.CamPowerThroughUSB = True

			' Some machines end this port-name string with "(COM" and others do not. The FTDI code
			' below is different on each machine in this module.
			ObrobexSetting.DSPRecognizeString = "USB Serial Port (COM"
			ObrobexSetting.DSPRS232FTDICode = "FTFBXH24"
			ObrobexSetting.DSPUseFTDICodeForRecognition = True
			' Handshake comes from System.IO.Ports, which is imported at the top. Every imaging
			' preset uses RequestToSend, assigned after iif is built.
			ObrobexSetting.iif.RS232Handshaking = Handshake.RequestToSend


			ObrobexSetting.LaserWarmingUpTime = 100
			ObrobexSetting.FlushTime = 50
			ObrobexSetting.OffsetInternalTemperature = 0

			' The first array is identical on Zaltadex, Obrobex and Bar-Dordeza. Only the second
			' and third arrays are tuned per machine. For example, position 4 goes 60, 84, 90
			' here.
			ObrobexSetting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 50, 60, 60, 75}, _
																						 New Byte() {0, 0, 55, 75, 84, 95}, _
																						 New Byte() {0, 0, 66, 85, 90, 105})


			ObrobexSetting.isShallowSub = False
			ObrobexSetting.hasSubmode = False
            ObrobexSetting.PIC.WaterSensor = False
            ObrobexSetting.hasWaterDetectionSensor = False
            ObrobexSetting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            ObrobexSetting.hasPressureSensor = False


            ' Obrobex carries its own release date, which is independent of the dates on its
            ' neighbouring presets.
            ObrobexSetting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2018, 6, 27))

            Return ObrobexSetting
        End Function


        ''' <summary>
        ''' These two constants feed SerialNumber and HardwareNr in Bar_Dordeza and can be read
        ''' without building the preset.
        ''' </summary>
        Public Const Bar_Dordeza_SerNr As String = "CS-2014-63"
        Public Const Bar_Dordeza_HardwareNr As String = "FTWGYT0AA"

        ''' <summary>
        ''' Unlike the other presets, this one turns on submode, water detection and the external
        ''' pressure sensor. It also sets the digital outputs field by field instead of through
        ''' Configure.
        ''' </summary>
        Public Function Bar_Dordeza() As SolraVikSetting
            Dim barDordezaSetting = Defaults(Machines.ElectronicType.Ruud)
            barDordezaSetting.name = "Bar-Dordeza"
            barDordezaSetting.SerialNumber = Machines.Bar_Dordeza_SerNr
            barDordezaSetting.HardwareNr = Machines.Bar_Dordeza_HardwareNr

            ' Bar-Dordeza, ALTEREL II and Renbevik zero all three offsets right after the identity
            ' fields. Zaltadex, Obrobex and Cysaza zero only the temperature offset, and do it
            ' later.
            barDordezaSetting.OffsetInternalTemperature = 0
            barDordezaSetting.OffsetInternalVoltage = 0
            barDordezaSetting.OffsetPressure = 0

            barDordezaSetting.SampleCorespeed = 2.2
            barDordezaSetting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
                                                     New channel("FWS R", 130, Drawing.Color.Black), _
                                                     New channel("FWS L", 132, Drawing.Color.Black), _
                                                     New channel("SWS", 134, Drawing.Color.Blue, True, 3, 0, 110), _
                                                     New channel("FL Yellow", 136, Drawing.Color.GreenYellow, True, 4, 0, 110), _
                                                     New channel("FL Orange", 138, Drawing.Color.Orange, True, 5, 0, 110), _
                                                     New channel("FL Red", 140, Drawing.Color.Red, True, 6, 0, 120)}
            barDordezaSetting.hasCurvature = True
            ' At -6.906 this is the most negative trigger offset among the presets here. ALTEREL
            ' II has the least negative, at -1.625.
            barDordezaSetting.triggerlevelOffset = -6.906201117
            barDordezaSetting.triggerlevelConstant = 1.07365100249
            barDordezaSetting.setHasPic(True)
            barDordezaSetting.PIC = New PICSettings
            barDordezaSetting.PIC.ConcentrationCounter = True
            barDordezaSetting.EnableHardwareConcentration = False
            barDordezaSetting.PIC.I2C = True
            barDordezaSetting.PIC.I2CAbsPressure = True
            barDordezaSetting.PIC.I2CDiffPressure = True
            barDordezaSetting.PIC.HallSensor = True
            barDordezaSetting.PIC.I2CPMTLevelControl = True
            barDordezaSetting.PIC.I2CSheathPump = True
            barDordezaSetting.PIC.I2CTemp_Sheath = True
            barDordezaSetting.PIC.I2CTemp_PMT = True
            barDordezaSetting.PIC.I2CTemp_Laser = True
            barDordezaSetting.PIC.I2CTemp_System = True
            barDordezaSetting.PIC.DefaultSheathSpeed = 71.4
            barDordezaSetting.PIC.I2CSamplePump = True
            barDordezaSetting.PIC.I2CFTDIPowerSwitch = True
            ' hasPressureSensor is never assigned in this preset, so it keeps its Defaults value
            ' even though this PIC flag is on.
            barDordezaSetting.PIC.I2CExtPressure = True

            barDordezaSetting.hasDCSamplePump = True
            barDordezaSetting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
            ' CytoSelector is set False explicitly only in Bar-Dordeza, ALTEREL II, LORDETEC_Base
            ' and Renbevik. Zaltadex, Obrobex and Cysaza leave the PICSettings starting value.
            barDordezaSetting.PIC.CytoSelector = False

            ' These three field assignments set the same name, type and Visible value that the
            ' other presets pass to Configure for output 0.
            barDordezaSetting.digitalOutputs(0).name = "Bypass PinchValve"
            barDordezaSetting.digitalOutputs(0).type = digitalOutput.DI_Type.PinchValveBypass
            barDordezaSetting.digitalOutputs(0).Visible = False
            ' Here the flag follows the output fields, while other presets set it before. Each is
            ' a separate assignment, so neither order is forced by this code.
            barDordezaSetting.hasBypassPinchValve = True
            barDordezaSetting.digitalOutputs(1).name = "External PinchValve"
            barDordezaSetting.digitalOutputs(1).type = digitalOutput.DI_Type.ExternalPinchValve
            ' Cysaza and Renbevik pass True to Configure for the same external valve on output 1,
            ' which matches the Visible True set here.
            barDordezaSetting.digitalOutputs(1).Visible = True
            ' hasExternalPinchValve is True only where output 1 is given the ExternalPinchValve
            ' type, which happens in Bar-Dordeza, Cysaza and Renbevik.
            barDordezaSetting.hasExternalPinchValve = True
            ' Outputs 5 and 6 get only a name and a type here. Their Visible flag keeps the value
            ' from Defaults.
            barDordezaSetting.digitalOutputs(6).name = "DSP setup"
            barDordezaSetting.digitalOutputs(6).type = digitalOutput.DI_Type.DSPSetup
            barDordezaSetting.digitalOutputs(5).name = "DSP reset"
            barDordezaSetting.digitalOutputs(5).type = digitalOutput.DI_Type.DSPReset

            barDordezaSetting.hasVref = True
            barDordezaSetting.hasSubmode = True
            ' hasWaterDetectionSensor and PIC.WaterSensor are both True here. LORDETEC_Base is the
            ' only other preset with water detection on.
            barDordezaSetting.hasWaterDetectionSensor = True
            barDordezaSetting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            barDordezaSetting.PIC.WaterSensor = True
            ' Gain, Brightness and the other iif properties below must follow this constructor,
            ' since it replaces the iif object.
            barDordezaSetting.iif = New IIFSettings(0S, 0S, 0S, 0S, 1280S, 1024S, True, False, 0S, True, True, _
                                                 barDordezaSetting.channels(3), True, 170496UI, 0.41875F, 460800)
            ' Gain and Brightness are set only here and in LORDETEC I (Gain 10, Brightness 4).
            ' LORDETEC II sets Brightness 0 and dBGain instead of Gain.
            barDordezaSetting.iif.Gain = 11
            barDordezaSetting.iif.Brightness = 4
            barDordezaSetting.iif.minimumRequiredDSPVersion = "20110223"
            ' This recognition string has no "(COM" suffix, the same as on ALTEREL II and
            ' Renbevik.
            barDordezaSetting.DSPRecognizeString = "USB Serial Port"
            barDordezaSetting.DSPRS232FTDICode = "FTGAMEM3"
            barDordezaSetting.DSPUseFTDICodeForRecognition = True
            barDordezaSetting.iif.RS232Handshaking = Handshake.RequestToSend
            barDordezaSetting.iif.CamPowerThroughUSB = True
            ' This flag is set after iif is built. The order is the reverse of Obrobex and Cysaza.
            barDordezaSetting.hasImageAndFlow = True
            ' FlushTime is not assigned in this preset, so it keeps the Defaults value.
            barDordezaSetting.LaserWarmingUpTime = 120

            ' The values rise from array to array, but not necessarily along an array. The second
            ' array holds 85 at position 4 and 81 at position 5.
            barDordezaSetting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 50, 60, 60, 75}, _
                                                              New Byte() {0, 0, 60, 85, 81, 85}, _
                                                              New Byte() {0, 0, 66, 90, 90, 100})

            barDordezaSetting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2016, 9, 21))
            Return barDordezaSetting
        End Function

        ''' <summary>
        ''' Ten channels. After the seven used elsewhere come a DSP entry, a second trigger and FL
        ''' Green, so FL Green is at index 9 and channels(3) is still SWS.
        ''' </summary>
        Public Function ALTEREL_II() As SolraVikSetting
            ' ALTEREL II is the only preset here with an external trigger, an external pump and a
            ' feedback LED on output 7. It is also the first preset with the ten-channel layout
            ' that Renbevik repeats.
            Dim alterelSetting = Defaults(Machines.ElectronicType.Ruud)
            alterelSetting.name = "ALTEREL_II"
            alterelSetting.SerialNumber = Machines.ALTEREL_II_SerNr
            alterelSetting.HardwareNr = Machines.ALTEREL_II_HardwareNr
            alterelSetting.OffsetInternalTemperature = 0
            alterelSetting.OffsetInternalVoltage = 0
            alterelSetting.OffsetPressure = 0

            alterelSetting.SampleCorespeed = 2.2
            ' FL Yellow uses Color.Yellow rather than the GreenYellow of Zaltadex. SWS takes 2 and
            ' FL Green 3 as the fifth argument. The DSP and Trigger2 entries take 0, like
            ' Trigger1.
            alterelSetting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
                                               New channel("FWS R", 130, Drawing.Color.Black), _
                                               New channel("FWS L", 132, Drawing.Color.Black), _
                                               New channel("SWS", 134, Drawing.Color.Blue, True, 2, 0, 110), _
                                               New channel("FL Yellow", 136, Drawing.Color.Yellow, True, 4, 0, 110), _
                                               New channel("FL Orange", 138, Drawing.Color.Orange, True, 5, 0, 110), _
                                               New channel("FL Red", 140, Drawing.Color.Red, True, 6, 0, 120), _
                                               New channel("DSP", 0, Drawing.Color.Gray, False, False), _
                                               New channel("Trigger2", 0, Drawing.Color.Gray, False, False), _
                                               New channel("FL Green", 146, Drawing.Color.Green, True, 3, 0, 110)}

            alterelSetting.hasCurvature = True
            ' This is the calibration pair measured for this machine, assigned together like the
            ' pairs in the other presets.
            alterelSetting.triggerlevelOffset = -1.62463687226
            alterelSetting.triggerlevelConstant = 1.06165954677
            alterelSetting.setHasPic(True)
            alterelSetting.PIC = New PICSettings
            alterelSetting.PIC.ConcentrationCounter = True
            alterelSetting.EnableHardwareConcentration = False
            alterelSetting.PIC.I2C = True
            alterelSetting.PIC.I2CAbsPressure = True
            alterelSetting.PIC.I2CDiffPressure = True
            alterelSetting.PIC.HallSensor = True
            alterelSetting.PIC.I2CPMTLevelControl = True
            alterelSetting.PIC.I2CSheathPump = True
            alterelSetting.PIC.I2CTemp_Sheath = True
            alterelSetting.PIC.I2CTemp_PMT = True
            alterelSetting.PIC.I2CTemp_Laser = True
            alterelSetting.PIC.I2CTemp_System = True
            alterelSetting.PIC.DefaultSheathSpeed = 69
            alterelSetting.PIC.I2CSamplePump = True
            alterelSetting.PIC.I2CFTDIPowerSwitch = True
            alterelSetting.PIC.I2CExtPressure = False

            alterelSetting.hasDCSamplePump = True
            alterelSetting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
            alterelSetting.PIC.CytoSelector = False
            alterelSetting.hasBypassPinchValve = True
            ' This is set False explicitly. Output 1 is not configured here, so it keeps its
            ' Defaults state rather than holding an external valve.
            alterelSetting.hasExternalPinchValve = False
            ' 7 is the index of the output configured below as ExternalTriggerLed, so change the
            ' two together.
            alterelSetting.ExternalTriggerFeedbackLed = 7
            alterelSetting.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            alterelSetting.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            alterelSetting.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)
            ' Outputs 0, 5, 6 and 7 are configured here. Output 7 carries ExternalTriggerLed,
            ' which ExternalTriggerFeedbackLed above points to.
            alterelSetting.digitalOutputs(7).Configure("External Triggerled", False, digitalOutput.DI_Type.ExternalTriggerLed)

            ' Only this preset turns the external trigger on. Renbevik sets HasExternalTrigger
            ' False and leaves ExternalTriggerIsPulse at the Defaults value, and the other presets
            ' assign neither.
            alterelSetting.HasExternalTrigger = True
            alterelSetting.ExternalTriggerIsPulse = True
            ' The overlap value of 15 is set only here, together with the pump flag. Renbevik
            ' turns the pump off and sets no overlap time.
            alterelSetting.hasExternalPump = True
            alterelSetting.ExternalPumpTime_OverlapWithNormalFlush = 15

            alterelSetting.hasVref = True
            alterelSetting.hasSubmode = False
            alterelSetting.hasWaterDetectionSensor = False
            alterelSetting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            alterelSetting.PIC.WaterSensor = False

            ' The first argument is 7 here, 10 on Obrobex, Cysaza and Renbevik, and 0 on
            ' Bar-Dordeza and LORDETEC_Base. The single-precision argument 0.67 is shared with
            ' Renbevik.
            alterelSetting.iif = New IIFSettings(7S, 0S, 0S, 0S, 1280S, 1024S, True, False, 0S, True, True, _
                                               alterelSetting.channels(3), True, 170496UI, 0.67F, 460800)
            ' Every imaging preset here sets the same minimum DSP version string right after
            ' building iif.
            alterelSetting.iif.minimumRequiredDSPVersion = "20110223"

            alterelSetting.DSPRecognizeString = "USB Serial Port"
            alterelSetting.DSPRS232FTDICode = "FTGAMFHX"
            alterelSetting.DSPUseFTDICodeForRecognition = True
            alterelSetting.iif.RS232Handshaking = Handshake.RequestToSend
            alterelSetting.iif.CamPowerThroughUSB = True
            alterelSetting.hasImageAndFlow = True
            ' FlushTime is not assigned here, so this preset keeps the Defaults value.
            alterelSetting.LaserWarmingUpTime = 120

            ' Seven entries per array here, one more than on the seven-channel machines.
            alterelSetting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 65, 80, 80, 80, 90, 0}, _
                                                         New Byte() {0, 70, 90, 90, 90, 100, 0}, _
                                                         New Byte() {0, 74, 100, 100, 100, 110, 0})

            ' This date is the one callers see, since nothing after it reassigns
            ' machineConfigurationRelease.
            alterelSetting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2015, 5, 4))
            Return alterelSetting
        End Function

        ''' <summary>
        ''' These constants feed SerialNumber and HardwareNr in Cysaza and can be read without
        ''' building the preset.
        ''' </summary>
        Public Const Cysaza_SerNr As String = "CS-2015-68"
        Public Const Cysaza_HardwareNr As String = "FTXOO0PGA"

        ''' <summary>
        ''' Cysaza follows the same sequence as Obrobex. It adds the flow-through pressure sensor
        ''' flag and an external pinch valve on output 1, and it uses a six-channel layout.
        ''' </summary>
        Public Function Cysaza() As SolraVikSetting
            Dim CysazaSetting = Defaults(Machines.ElectronicType.Ruud)
            CysazaSetting.name = "Cysaza"
            CysazaSetting.SerialNumber = Machines.Cysaza_SerNr
            CysazaSetting.HardwareNr = Machines.Cysaza_HardwareNr

            CysazaSetting.SampleCorespeed = 2.2
            ' Only six channels, with no FL Yellow. channels(3) is still SWS, which the
            ' IIFSettings call below depends on.
            CysazaSetting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
                                                     New channel("FWS R", 130, Drawing.Color.Black), _
                                                     New channel("FWS L", 132, Drawing.Color.Black), _
                                                     New channel("SWS", 134, Drawing.Color.Blue, True, 4, 0, 110), _
                                                     New channel("FL Orange", 136, Drawing.Color.Orange, True, 6, 0, 120), _
                                                     New channel("FL Red", 138, Drawing.Color.Red, True, 3, 0, 110)}

            CysazaSetting.hasCurvature = True
            ' This is the calibration pair for this machine. It is close to LORDETEC II's -5.549
            ' and 1.0696, but the two are measured separately.
            CysazaSetting.triggerlevelOffset = -5.56103352
            CysazaSetting.triggerlevelConstant = 1.07511830449
            CysazaSetting.setHasPic(True)
            CysazaSetting.PIC = New PICSettings
            CysazaSetting.PIC.ConcentrationCounter = True
            CysazaSetting.EnableHardwareConcentration = False
            CysazaSetting.PIC.I2C = True
            CysazaSetting.PIC.I2CAbsPressure = True
            CysazaSetting.PIC.I2CDiffPressure = True
            ' Only Cysaza and LORDETEC II turn this flag on.
            CysazaSetting.PIC.FlowThroughPressureSensors = True
            CysazaSetting.PIC.HallSensor = True
            CysazaSetting.PIC.I2CPMTLevelControl = True
            CysazaSetting.PIC.I2CSheathPump = True
            CysazaSetting.PIC.I2CTemp_Sheath = True
            CysazaSetting.PIC.I2CTemp_PMT = True
            CysazaSetting.PIC.I2CTemp_Laser = True
            CysazaSetting.PIC.I2CSamplePump = True
            CysazaSetting.PIC.I2CTemp_System = True
            CysazaSetting.PIC.I2CFTDIPowerSwitch = True
            CysazaSetting.PIC.DefaultSheathSpeed = 67.5
            CysazaSetting.PIC.I2CExtPressure = False
            CysazaSetting.hasDCSamplePump = True
            CysazaSetting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)

            CysazaSetting.hasBypassPinchValve = True
            ' Both valve flags are True here, and outputs 0 and 1 are configured to match them
            ' just below.
            CysazaSetting.hasExternalPinchValve = True

            CysazaSetting.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            ' Output 1 drives the external pinch valve here, matching hasExternalPinchValve above.
            CysazaSetting.digitalOutputs(1).Configure("External PinchValve", True, digitalOutput.DI_Type.ExternalPinchValve)
            CysazaSetting.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            CysazaSetting.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)

            CysazaSetting.hasVref = True


            CysazaSetting.hasImageAndFlow = True
            ' Cysaza is the only preset here that passes a nonzero second argument (4). The
            ' single-precision argument 0.6090909 is shared with LORDETEC_Base.
            CysazaSetting.iif = New IIFSettings(10S, 4S, 0S, 0S, 1280S, 1024S, True, False, 0S, True, True, _
                                                CysazaSetting.channels(3), True, 170496UI, 0.6090909F, 460800)
            CysazaSetting.iif.minimumRequiredDSPVersion = "20110223"
            CysazaSetting.iif.CamPowerThroughUSB = True

            ' This string ends with "(COM", as on Obrobex and LORDETEC_Base.
            CysazaSetting.DSPRecognizeString = "USB Serial Port (COM"
            CysazaSetting.DSPRS232FTDICode = "FTB3RPIF"
            CysazaSetting.DSPUseFTDICodeForRecognition = True
            CysazaSetting.iif.RS232Handshaking = Handshake.RequestToSend


            CysazaSetting.LaserWarmingUpTime = 100
            CysazaSetting.FlushTime = 50
            CysazaSetting.OffsetInternalTemperature = 0

            ' The first, second and fifth positions are 0 in all three arrays.
            CysazaSetting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 75, 50, 0, 60}, _
                                                                     New Byte() {0, 0, 95, 55, 0, 84}, _
                                                                     New Byte() {0, 0, 105, 66, 0, 90})


            ' With six channels, the PMT arrays below still have six entries, the same as the
            ' seven-channel machines.
            CysazaSetting.isShallowSub = False
            CysazaSetting.hasSubmode = False
            CysazaSetting.PIC.WaterSensor = False
            CysazaSetting.hasWaterDetectionSensor = False
            CysazaSetting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            CysazaSetting.hasPressureSensor = False

            ' This date is the last assignment to machineConfigurationRelease, so it is the one
            ' returned.
            CysazaSetting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2017, 6, 22))
            Return CysazaSetting
        End Function

        ''' <summary>
        ''' LORDETEC II starts from LORDETEC_Base and overrides only identity, calibration, the FTDI
        ''' code, sheath speed and camera values. Channels, PMT presets, outputs and water detection
        ''' all come from the base.
        ''' </summary>
        Public Function LORDETEC_II() As SolraVikSetting
            Dim setting = LORDETEC_Base()

            setting.name = "LORDETEC II"
            setting.SerialNumber = Machines.LORDETEC_II_SerNr
            setting.HardwareNr = Machines.LORDETEC_II_HardwareNr
            ' This calibration pair replaces nothing from the base, because LORDETEC_Base never
            ' assigns trigger offset or constant. Those values would otherwise stay at the
            ' Defaults values.
            setting.triggerlevelOffset = -5.54938547513
            setting.triggerlevelConstant = 1.06959579412
            ' This works on the PICSettings object that LORDETEC_Base created and returned, so the
            ' base must keep assigning PIC before these callers touch it.
            setting.PIC.FlowThroughPressureSensors = True
            ' LORDETEC_Base turns on FTDI recognition but assigns no code, so each LORDETEC preset
            ' must supply its own value here.
            setting.DSPRS232FTDICode = "FTGAMDCI"
            setting.PIC.DefaultSheathSpeed = 69
            ' These writes depend on the iif object that LORDETEC_Base constructed. Removing
            ' imaging from the base would leave these lines writing to whatever iif Defaults
            ' provides.
            setting.iif.Brightness = 0
            setting.iif.dBGain = 15.1

            ' This overwrites the date LORDETEC_Base already set, so the returned setting carries
            ' this value.
            setting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2017, 11, 21))
            Return setting
        End Function

        Public Function LORDETEC_I() As SolraVikSetting
            Dim setting = LORDETEC_Base()

            setting.name = "LORDETEC I"
            setting.SerialNumber = Machines.LORDETEC_I_SerNr
            setting.HardwareNr = Machines.LORDETEC_I_HardwareNr
            setting.triggerlevelOffset = -2.63139664800
            setting.triggerlevelConstant = 1.06198817
            setting.DSPRS232FTDICode = "FTGAMEKA"
            setting.PIC.DefaultSheathSpeed = 67.8
            setting.iif.Brightness = 4
            setting.iif.Gain = 10
            ' This date equals the base's date. Dropping the line would still return the same
            ' date, held in the base's own VersionTrackableClass object.
            setting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2017, 11, 21))
            Return setting
        End Function

        Public Function LORDETEC_Base() As SolraVikSetting
            Dim setting = Defaults(Machines.ElectronicType.Ruud)

            ' Both LORDETEC presets overwrite this name. It survives only when LORDETEC_Base is
            ' called directly.
            setting.name = "LORDETEC Base"
            setting.SampleCorespeed = 2.2
            ' FWS L comes before FWS R here, the reverse of the other presets, so channel arrays
            ' cannot be copied between presets unchanged.
            setting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
                                               New channel("FWS L", 130, Drawing.Color.Black), _
                                               New channel("FWS R", 132, Drawing.Color.Black), _
                                               New channel("SWS", 134, Drawing.Color.Blue, True, 4, 0, 110), _
                                               New channel("FL Yellow", 136, Drawing.Color.Yellow, True, 5, 0, 110), _
                                               New channel("FL Orange", 138, Drawing.Color.Orange, True, 6, 0, 110), _
                                               New channel("FL Red", 140, Drawing.Color.Red, True, 3, 0, 120)}
            ' PMT presets are set before the PIC block here. For example, position 3 rises 80, 90,
            ' 100 across the three arrays.
            setting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 0, 80, 55, 75, 75}, _
                                                              New Byte() {0, 0, 90, 60, 85, 85}, _
                                                              New Byte() {0, 0, 100, 65, 95, 95})
            setting.hasCurvature = True
            setting.hasVref = True

            setting.setHasPic(True)
            setting.PIC = New PICSettings
            setting.PIC.ConcentrationCounter = True
            setting.EnableHardwareConcentration = False

            setting.PIC.HallSensor = True
            setting.PIC.I2C = True
            setting.PIC.I2CAbsPressure = True
            setting.PIC.I2CDiffPressure = True
            setting.PIC.I2CPMTLevelControl = True
            setting.PIC.I2CSheathPump = True
            setting.PIC.I2CTemp_Sheath = True
            setting.PIC.I2CTemp_PMT = True
            setting.PIC.I2CTemp_Laser = True
            setting.PIC.I2CTemp_System = True
            setting.PIC.I2CSamplePump = True
            setting.PIC.I2CFTDIPowerSwitch = True
            setting.PIC.I2CExtPressure = False
            ' Both callers replace this sheath speed with their own value.
            setting.PIC.DefaultSheathSpeed = 58
            setting.hasDCSamplePump = True
            setting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
            setting.PIC.CytoSelector = False
            setting.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            ' On this machine output 1 is a deflate valve, not the external pinch valve used on
            ' Bar-Dordeza, Cysaza and Renbevik.
            setting.digitalOutputs(1).Configure("Deflate PinchValve", False, digitalOutput.DI_Type.DeflatePinchValve)
            setting.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            setting.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)

            ' hasBypassPinchValve is set after outputs 0, 1, 5 and 6 are configured. Each is an
            ' independent assignment.
            setting.hasBypassPinchValve = True
            ' isShallowSub is on only for the LORDETEC machines in this module.
            setting.isShallowSub = True
            setting.hasSubmode = False
            ' LORDETEC_Base and Bar-Dordeza are the only presets here with water detection on.
            ' Both keep hasWaterDetectionSensor and PIC.WaterSensor equal.
            setting.hasWaterDetectionSensor = True
            setting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            setting.PIC.WaterSensor = True

            setting.hasImageAndFlow = True
            ' The channels(3) passed here is SWS, even though FWS L and FWS R are swapped before
            ' it. Because the constructor gets 0 as its first argument, the callers then set
            ' Brightness and Gain or dBGain.
            setting.iif = New IIFSettings(0S, 0S, 0S, 0S, 1280S, 1024S, True, False, 0S, True, True, _
                                          setting.channels(3), True, 170496UI, 0.6090909F, 460800)
            setting.iif.minimumRequiredDSPVersion = "20110223"
            ' This string ends with "(COM", the same as on Obrobex and Cysaza.
            setting.DSPRecognizeString = "USB Serial Port (COM"
            setting.DSPUseFTDICodeForRecognition = True
            setting.iif.RS232Handshaking = Handshake.RequestToSend
            setting.iif.CamPowerThroughUSB = True
            ' FlushTime is not assigned here, so both LORDETEC presets keep the Defaults value.
            setting.LaserWarmingUpTime = 120


            setting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2017, 11, 21))
            Return setting
        End Function

#Region "new"
        ''' <summary>
        ''' These constants feed SerialNumber and HardwareNr in Renbevik and can be read without
        ''' building the preset.
        ''' </summary>
        Public Const Renbevik_SerNr As String = "CS-2015-71"
        Public Const Renbevik_HardwareNr As String = "FTYHJIJAA"

        ''' <summary>
        ''' Same ten-channel layout and PMT presets as ALTEREL_II, but with no external trigger or
        ''' external pump, and with an external pinch valve on output 1.
        ''' </summary>
        Public Function Renbevik() As SolraVikSetting
            Dim renbevikSetting = Defaults(Machines.ElectronicType.Ruud)
            ' The name field gets "Brireno", not the function's name, so anything reading name
            ' sees that string. The identity constants still use the Renbevik identifiers.
            renbevikSetting.name = "Brireno"
            renbevikSetting.SerialNumber = Machines.Renbevik_SerNr
            renbevikSetting.HardwareNr = Machines.Renbevik_HardwareNr
            renbevikSetting.OffsetInternalTemperature = 0
            renbevikSetting.OffsetInternalVoltage = 0
            renbevikSetting.OffsetPressure = 0

            renbevikSetting.SampleCorespeed = 2.2
            ' This array is identical to ALTEREL II, including Color.Yellow and the fifth
            ' arguments 2 for SWS and 3 for FL Green.
            renbevikSetting.channels = New channel() {New channel("Trigger1", 0, Drawing.Color.Gray, False, False), _
                                             New channel("FWS R", 130, Drawing.Color.Black), _
                                             New channel("FWS L", 132, Drawing.Color.Black), _
                                             New channel("SWS", 134, Drawing.Color.Blue, True, 2, 0, 110), _
                                             New channel("FL Yellow", 136, Drawing.Color.Yellow, True, 4, 0, 110), _
                                             New channel("FL Orange", 138, Drawing.Color.Orange, True, 5, 0, 110), _
                                             New channel("FL Red", 140, Drawing.Color.Red, True, 6, 0, 120), _
                                             New channel("DSP", 0, Drawing.Color.Gray, False, False), _
                                             New channel("Trigger2", 0, Drawing.Color.Gray, False, False), _
                                             New channel("FL Green", 146, Drawing.Color.Green, True, 3, 0, 110)}

            renbevikSetting.hasCurvature = True
            ' This is the calibration pair for this machine. It differs from ALTEREL II's pair
            ' even though the two share a channel layout.
            renbevikSetting.triggerlevelOffset = -4.20416201061
            renbevikSetting.triggerlevelConstant = 1.0632188632
            renbevikSetting.setHasPic(True)
            renbevikSetting.PIC = New PICSettings
            renbevikSetting.PIC.ConcentrationCounter = True
            renbevikSetting.EnableHardwareConcentration = False
            renbevikSetting.PIC.I2C = True
            renbevikSetting.PIC.I2CAbsPressure = True
            renbevikSetting.PIC.I2CDiffPressure = True
            renbevikSetting.PIC.HallSensor = True
            renbevikSetting.PIC.I2CPMTLevelControl = True
            renbevikSetting.PIC.I2CSheathPump = True
            renbevikSetting.PIC.I2CTemp_Sheath = True
            renbevikSetting.PIC.I2CTemp_PMT = True
            renbevikSetting.PIC.I2CTemp_Laser = True
            renbevikSetting.PIC.I2CTemp_System = True
            renbevikSetting.PIC.DefaultSheathSpeed = 68.6
            renbevikSetting.PIC.I2CSamplePump = True
            renbevikSetting.PIC.I2CFTDIPowerSwitch = True
            renbevikSetting.PIC.I2CExtPressure = False

            renbevikSetting.hasDCSamplePump = True
            renbevikSetting.DCSamplePump = New DCSamplePump(0.1, New DateTime(1990, 1, 1), 0.00007)
            renbevikSetting.PIC.CytoSelector = False
            renbevikSetting.hasBypassPinchValve = True
            renbevikSetting.hasExternalPinchValve = True
            renbevikSetting.digitalOutputs(0).Configure("Bypass PinchValve", False, digitalOutput.DI_Type.PinchValveBypass)
            ' Output 1 gets the ExternalPinchValve type, matching hasExternalPinchValve True
            ' above. The same call appears in Cysaza.
            renbevikSetting.digitalOutputs(1).Configure("External PinchValve", True, digitalOutput.DI_Type.ExternalPinchValve)
            renbevikSetting.digitalOutputs(5).Configure("DSP reset", False, digitalOutput.DI_Type.DSPReset)
            renbevikSetting.digitalOutputs(6).Configure("DSP setup", False, digitalOutput.DI_Type.DSPSetup)


            ' Both flags are set False explicitly, and ExternalTriggerIsPulse and the pump overlap
            ' time are left unset. Zaltadex, Obrobex, Bar-Dordeza, Cysaza and LORDETEC_Base assign
            ' neither flag.
            renbevikSetting.HasExternalTrigger = False
            renbevikSetting.hasExternalPump = False
            renbevikSetting.hasVref = True
            renbevikSetting.hasSubmode = False
            renbevikSetting.hasWaterDetectionSensor = False
            renbevikSetting.WaterDetectionConnection = SolraVikSetting.WaterDetectionEnum.PICDirect
            renbevikSetting.PIC.WaterSensor = False


            ' channels(3) is SWS in this ten-channel layout too, as in ALTEREL_II.
            renbevikSetting.iif = New IIFSettings(10S, 0S, 0S, 0S, 1280S, 1024S, True, False, 0S, True, True, _
                                                renbevikSetting.channels(3), True, 170496UI, 0.67F, 460800)
            ' The first constructor argument above is 10 here, against 7 on ALTEREL II. Every
            ' other constructor argument matches that preset.
            renbevikSetting.iif.minimumRequiredDSPVersion = "20110223"

            ' This string has no "(COM" suffix, as on Bar-Dordeza and ALTEREL II.
            renbevikSetting.DSPRecognizeString = "USB Serial Port"
            renbevikSetting.DSPRS232FTDICode = "FTGAME1B"
            renbevikSetting.DSPUseFTDICodeForRecognition = True
            renbevikSetting.iif.RS232Handshaking = Handshake.RequestToSend
            renbevikSetting.iif.CamPowerThroughUSB = True
            renbevikSetting.hasImageAndFlow = True
            ' FlushTime is not assigned here, so this preset keeps the Defaults value.
            renbevikSetting.LaserWarmingUpTime = 120

            ' These arrays are identical to ALTEREL II's seven-entry arrays. The first and last
            ' positions are 0 in all three.
            renbevikSetting.CytoUSBSettings.setPMTLevelPresets(New Byte() {0, 65, 80, 80, 80, 90, 0}, _
                                                         New Byte() {0, 70, 90, 90, 90, 100, 0}, _
                                                         New Byte() {0, 74, 100, 100, 100, 110, 0})

            ' This date is the only one assigned in Renbevik, so it is the one callers see.
            renbevikSetting.machineConfigurationRelease = New VersionTrackableClass(New DateTime(2015, 10, 20))


            Return renbevikSetting
        End Function

#End Region

    End Module

End Namespace
