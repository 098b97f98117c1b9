Namespace CytoSettings

    ''' <summary>
    ''' The configuration of one instrument: identity, channels, modules, timings and sensor limits. The
    ''' presets in Machines fill it; data files carry a copy.
    ''' </summary>
    <Serializable>
    Public Class SolraVikSetting

        Public Enum WaterDetectionEnum
            PICDirect
            FTDI
        End Enum

#Region "Identity"
        Public name As String
        Public SerialNumber As String
        Public HardwareNr As String
        Public OldHardwareNrs As String()
        Public machineName As String
        Public Softwareversion As Integer
        Public HighVoltageType As Machines.ElectronicType
        Public machineConfigurationRelease As Serializing.Serializing.VersionTrackableClass
#End Region

#Region "Parts"
        Public channels As channel()
        Public digitalOutputs As digitalOutput()
        Public PIC As PICSettings
        Public iif As IIFSettings
        Public CytoUSBSettings As CytoUSBSettings.CytoUSBSettings
        Public SensorLimits As SensorHealthLimits
        Public DCSamplePump As Calibration.SamplePump.DCSamplePump
        Public samplePumpCalibration As Calibration.SamplePump.SamplePumpCalibrationData
        Public StainingModule As StainingModuleSettings
        Public BeadsOptions As BeadsModuleOptionsT
        Public MultiSampler As NewMultiSamplerSettings
        Public lowtabs As LowerTabs
        Public BackFlushTimeMode As BackflushTimeModeType
        Public WaterDetectionConnection As WaterDetectionEnum
#End Region

#Region "Flags"
        Public hasBypassPinchValve, hasCurvature, hasDCSamplePump, hasDualLaserDistance, hasExtBatteryVoltageSensor As Boolean
        Public hasExternalBatterie, hasExternalPinchValve, hasExternalPump, hasExternalSupply, HasExternalTrigger As Boolean
        Public hasFJDataElectronics, hasImageAndFlow, hasPressureSensor, hasSeperateHighLowPMTs, hasSubmode, hasVref As Boolean
        Public hasWaterDetectionSensor, isShallowSub, isSorter, hasGVModule, hasSheetPumpAdjust, hasSoftwareSubstractsLaserChannels As Boolean
        Public ExternalTriggerIsPulse As Boolean

        Public EnableHardwareConcentration, EnableIIFCamera, EnableCompressIIFImages, EnableSubmode, EnableWarmingUp, enableGPS As Boolean
        Public EnableOverrideBeamWidth, EnableOverrideSampleCoreSpeed As Boolean
        Public EnableAutoDeviceDetect, EnableAutoPowerSave, EnableAutoShutdownScheduleMode, EnableBackFlushScheduleMode As Boolean
        Public EnableCameraBackgroundCalibration, EnableClearLogBeforeMeasurement, EnableContinuMode, EnableDetectorNoiseLevelDetection As Boolean
        Public EnableExternalLogging, EnableExternalPump, EnableExternalTrigger, EnableGVModule, EnableLoggin, EnableSaveUnmatchedIIFFoto As Boolean
        Public EnableSeperateUSBProgram, EnableShallowSubMode, EnableStopPumps, EnableVoice, ExternalSheathMode, DisableResetDSP As Boolean
#End Region

#Region "Optics, trigger, serial ports"
        Public SampleCorespeed, LaserBeamWidth, sampleSpeedRatio, triggerlevelConstant, triggerlevelOffset, thresholdPCT, Vref_V As Double
        Public OverrideLaserBeamWidth, OverrideSampleCoreSpeed As Single
        Public DSPRecognizeString, DSPRS232FTDICode As String
        Public DSPUseFTDICodeForRecognition As Boolean
        Public comPortGPS, baudGPS As Integer
#End Region

#Region "Timings (seconds) and offsets"
        Public LaserWarmingUpTime As Double
        Public FlushTime, ExternalTriggerFeedbackLed, ExternalPumpTime_OverlapWithNormalFlush, State1SubModeTime, State2SubModeTime, State3SubModeTime As Integer
        Public ExternalPumpTime, ManualBackflushTime, AutoPowerSafeTime, BuoyLifeTime, MaximumBuoyLifeTime, CheckIfEverythingIsOkTimerTextBox As Integer
        Public HWCIntervalText, RealTimeDataViewTimerIntervalText, SeperateConcentrationText, FlushATime, CleaningFromSource1 As Integer
        Public FlushBTime, CleaningFromSource2, CleaningFromSource3, FillingLoopTime, SampleToInjectorTime, PressurizingTime, shallowIntPressureMin As Double
        Public OffsetInternalTemperature, OffsetInternalVoltage, OffsetPressure As Integer
        Public TabSettingsFilePath As String
#End Region

        Private _hasaPIC As Boolean
        Private _visualisationMode As ChannelAccessMode
        <NonSerialized> Private _channelList As List(Of ChannelWrapper)
        <NonSerialized> Private _mVTables As Dictionary(Of MeasurementSettings.LogConversion, Single())

        Public Sub New()
            SensorLimits = New SensorHealthLimits()
        End Sub

        Public Sub setHasPic(b As Boolean)
            _hasaPIC = b
        End Sub

        ''' <summary>The instrument's name and serial number as the folder database's columns.</summary>
        <System.ComponentModel.DisplayName("Machine"), System.ComponentModel.Category("Instrument")>
        Public ReadOnly Property InstrumentName As String
            Get
                Return name
            End Get
        End Property

        <System.ComponentModel.DisplayName("Serial number"), System.ComponentModel.Category("Instrument")>
        Public ReadOnly Property InstrumentSerialNumber As String
            Get
                Return SerialNumber
            End Get
        End Property

        Public ReadOnly Property hasaPIC As Boolean
            Get
                Return _hasaPIC
            End Get
        End Property

        Public ReadOnly Property isSimulator As Boolean
            Get
                Return SerialNumber = "SIM"
            End Get
        End Property

        Public ReadOnly Property GpsEnabled As Boolean
            Get
                Return enableGPS
            End Get
        End Property

        Public Function getHasLowHighChannelChecks() As Boolean
            Return channels IsNot Nothing AndAlso channels.Any(Function(c) c.hasLowCheck)
        End Function

#Region "Channel list"
        Public Function getChannelVisualisationMode() As ChannelAccessMode
            Return _visualisationMode
        End Function

        Public Sub setChannelVisualisationMode(m As ChannelAccessMode)
            If m <> _visualisationMode Then
                _visualisationMode = m
                _channelList = Nothing
            End If
        End Sub

        ''' <summary>
        ''' The channels as the analysis sees them, ID = list position. In the user mode the visible hardware
        ''' channels, with FWS L and FWS R of a curvature instrument joined into FWS and Curvature, a dual
        ''' focus channel split into its left and right half, and a high/low sensitivity pair ("X HS", "X LS")
        ''' of an instrument with separate high and low PMTs joined into a summed and a filtered channel.
        ''' In Optical_debugging mode every visible hardware channel as it is.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property ChannelList As List(Of ChannelWrapper)
            Get
                If _channelList Is Nothing Then _channelList = BuildChannelList()
                Return _channelList
            End Get
        End Property

        Private Function BuildChannelList() As List(Of ChannelWrapper)
            Dim list As New List(Of ChannelWrapper)
            If channels Is Nothing Then Return list
            For i As Integer = 0 To channels.Length - 1
                channels(i).HFIndex = i
                channels(i).LFIndex = i
            Next
            Dim userMode As Boolean = _visualisationMode <> ChannelAccessMode.Optical_debugging
            Dim fwsL As Integer = Array.FindIndex(channels, Function(c) c.Channel_Type = ChannelTypesEnum.FWSL)
            Dim fwsR As Integer = Array.FindIndex(channels, Function(c) c.Channel_Type = ChannelTypesEnum.FWSR)
            Dim joinFws As Boolean = userMode AndAlso hasCurvature AndAlso fwsL >= 0 AndAlso fwsR >= 0
            For i As Integer = 0 To channels.Length - 1
                Dim c As channel = channels(i)
                If Not c.visible Then Continue For
                If joinFws AndAlso (i = fwsL OrElse i = fwsR) Then
                    If i = Math.Min(fwsL, fwsR) Then
                        list.Add(New ChannelWrapper(New VirtualFWSCurvatureChannelInfo(fwsL, fwsR), list.Count, LineTypeEnum.StraightLine))
                        list.Add(New ChannelWrapper(New VirtualCurvatureChannelInfo(fwsL, fwsR), list.Count, LineTypeEnum.StraightLine))
                    End If
                ElseIf userMode AndAlso c.DualFocus Then
                    list.Add(New ChannelWrapper(New VirtualDualFocusChannelInfo(c.name, c.color, VirtualChannelInfo.VirtualChannelType.DualFocusLeft, i), list.Count, LineTypeEnum.StraightLine))
                    list.Add(New ChannelWrapper(New VirtualDualFocusChannelInfo(c.name, c.color, VirtualChannelInfo.VirtualChannelType.DualFocusRight, i), list.Count, LineTypeEnum.stripe))
                ElseIf userMode AndAlso hasSeperateHighLowPMTs AndAlso c.name.EndsWith(" HS") Then
                    Dim baseName As String = c.name.Substring(0, c.name.Length - 3)
                    Dim lf As channel = channels.FirstOrDefault(Function(o) o.name = baseName & " LS")
                    If lf Is Nothing Then
                        list.Add(New ChannelWrapper(i, list.Count, c, LineTypeEnum.StraightLine))
                    Else
                        c.LFIndex = Array.IndexOf(channels, lf)
                        lf.HFIndex = i
                        c.SolraVikOpticalUnitProperty = PMTOptionsEnum.AdjustablePMTs_seperateHighLowPMTS
                        lf.SolraVikOpticalUnitProperty = PMTOptionsEnum.AdjustablePMTs_seperateHighLowPMTS
                        list.Add(New ChannelWrapper(New VirtualHFSummedChannelInfo(baseName, c.color, c, lf), list.Count, LineTypeEnum.StraightLine))
                        list.Add(New ChannelWrapper(New VirtualLFFilteredChannelInfo(baseName, c.color, c, lf), list.Count, LineTypeEnum.stripe))
                    End If
                ElseIf userMode AndAlso hasSeperateHighLowPMTs AndAlso c.name.EndsWith(" LS") AndAlso channels.Any(Function(o) o.name = c.name.Substring(0, c.name.Length - 3) & " HS") Then
                    ' joined with its HS partner above
                Else
                    list.Add(New ChannelWrapper(i, list.Count, c, LineTypeEnum.StraightLine))
                End If
            Next
            Return list
        End Function

        Public Function getChannellistItem(i As Integer) As ChannelWrapper
            Return ChannelList(i)
        End Function

        ''' <summary>
        ''' The channel of this instrument's list that has the description of a channel of another
        ''' list (another file's settings, a stored plot), or Nothing.
        ''' </summary>
        Public Function getChannellistItem(other As ChannelWrapper) As ChannelWrapper
            Return ChannelList.FirstOrDefault(Function(w) w.Description = other.Description)
        End Function

        ''' <summary>
        ''' The first channel of the list of this type, or Nothing. The types no channel is named for are
        ''' the channels their callers take: the image-focus plot's SideScat and Image are FWS L and FWS R,
        ''' the alignment plot's Left is FWS R, a range gate's Event_Length is FWS, TotalFluorescence FL Red.
        ''' A visible hardware channel the list has joined (FWS L, FWS R in the user mode) is given as the
        ''' hardware channel, numbered as in the Optical_debugging list.
        ''' </summary>
        Public Function getChannellistItemByType(t As ChannelTypesEnum) As ChannelWrapper
            Select Case t
                Case ChannelTypesEnum.SideScat : t = ChannelTypesEnum.FWSL
                Case ChannelTypesEnum.Left, ChannelTypesEnum.Image : t = ChannelTypesEnum.FWSR
                Case ChannelTypesEnum.Event_Length : t = ChannelTypesEnum.FWS
                Case ChannelTypesEnum.TotalFluorescence : t = ChannelTypesEnum.FLRed
            End Select
            Dim w = ChannelList.FirstOrDefault(Function(c) c.Channeltype = t)
            Dim i = If(w Is Nothing AndAlso channels IsNot Nothing, Array.FindIndex(channels, Function(c) c.visible AndAlso c.Channel_Type = t), -1)
            Return If(i < 0, w, New ChannelWrapper(i, channels.Take(i).Count(Function(c) c.visible), channels(i), LineTypeEnum.StraightLine))
        End Function
#End Region

        ''' <summary>
        ''' The millivolts of each raw ADC byte value (0…255) for a data conversion: the lowest 16-bit
        ''' sample the instrument codes as that byte (the codings Data.Generator writes), the 16-bit
        ''' range spanning the reference voltage. A byte no sample is coded as keeps the value below it.
        ''' </summary>
        Public Function mV_lookupNew(c As MeasurementSettings.LogConversion) As Single()
            If _mVTables Is Nothing Then _mVTables = New Dictionary(Of MeasurementSettings.LogConversion, Single())
            Dim table As Single() = Nothing
            If _mVTables.TryGetValue(c, table) Then Return table
            Dim mVPerStep As Double = If(Vref_V > 0, Vref_V, 2.5) * 1000 / 65536
            Dim lowest(255) As Integer
            For b As Integer = 0 To 255
                lowest(b) = -1
            Next
            For v As Integer = 65535 To 0 Step -1
                Dim u As UShort = CUShort(v)
                Select Case c
                    Case MeasurementSettings.LogConversion.OriginalLog
                        lowest(Data.Generator.OriginalLogConversion(u)) = v
                    Case MeasurementSettings.LogConversion.Decade16_3bLog
                        lowest(Data.Generator.Decade163bLogConversion(u)) = v
                    Case Else
                        lowest(Data.Generator.Convert8BitLinear_Shift(u, c - MeasurementSettings.LogConversion.Linear8Bit_low)) = v
                End Select
            Next
            ReDim table(255)
            For b As Integer = 0 To 255
                If lowest(b) < 0 AndAlso b > 0 Then lowest(b) = lowest(b - 1)
                table(b) = CSng(Math.Max(lowest(b), 0) * mVPerStep)
            Next
            _mVTables(c) = table
            Return table
        End Function

    End Class

End Namespace
