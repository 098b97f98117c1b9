' The instrument's device-side modules (PIC, camera, digital outputs, sampler, pumps …). There is no
' device in this program: these classes hold what the presets set on them, to be read back.

Namespace CytoSettings

    <Serializable>
    Public Class PICSettings
        Public Enum ExternalSupplyPowerModeEnum
            InternalBattery_ExternalSupply
            InternalBattery_noExternalSupply
        End Enum
        Public Enum PowerSaveModeEnum
            direct
        End Enum
        Public Enum TurnOnTimerPolarityEnum
            Normal
            Reversed
        End Enum

        Public ConcentrationCounter, CytoSelector, DeHuiler, FlowThroughPressureSensors, HallSensor, I2C, I2CAbsPressure, I2CDiffPressure As Boolean
        Public I2CExtPressure, I2CFJDataElectronics, I2CFTDIPowerSwitch, I2CPMTLevelControl, I2CSamplePump, I2CSheathPump As Boolean
        Public I2CTemp_Buoy, I2CTemp_Laser, I2CTemp_PMT, I2CTemp_Sheath, I2CTemp_System, MultiSampler, PICIIF, Powerboard, TurnOnTimer, WaterSensor As Boolean
        Public DefaultSheathSpeed As Double
        Public CytoSelectorSettings As PIC.CytoSelector_settings
        Public MultiSampleSettings As PIC.MultiSampler_settings
        Public ExternalSupplyPower As ExternalSupplyPowerModeEnum
        Public PowerSaveMode As PowerSaveModeEnum
        Public TurnOnTimerPolarity As TurnOnTimerPolarityEnum
    End Class

    Public Enum BitDepth
        Mono8
        Mono16
    End Enum

    ''' <summary>
    ''' The imaging (IIF) camera: its trigger channel, the image scale and the background image.
    ''' </summary>
    <Serializable>
    Public Class IIFSettings
        Public TriggerChannel As channel
        Public ImageScaleMuPerPixel As Double
        Public opticalMagnification As Double
        Public Background As Image
        Public minimumRequiredDSPVersion As String
        Public RS232Handshaking As IO.Ports.Handshake
        Public CamPowerThroughUSB As Boolean
        Public BitDepth As BitDepth
        Public Brightness, Gain As Integer
        Public dBGain, CameraDelayFactor As Double

        Public Sub New(roiLeft As Integer, roiTop As Integer, roiRight As Integer, roiBottom As Integer, width As Integer, height As Integer,
                       b1 As Boolean, b2 As Boolean, i1 As Integer, b3 As Boolean, b4 As Boolean, triggerChannel As channel, b5 As Boolean,
                       timeBase As UInteger, imageScaleMuPerPixel As Double, baudRate As Integer)
            Me.TriggerChannel = triggerChannel
            Me.ImageScaleMuPerPixel = imageScaleMuPerPixel
        End Sub

        Public Sub New(channel As channel, laserEnergy As Double, minumumParticleSize As Integer, maximumParticleSize As Double, timeBaseAndCycle As UInteger, maxTriggers As Integer)
            TriggerChannel = channel
        End Sub
    End Class

    <Serializable>
    Public Class digitalOutput
        Public Enum DI_Type
            UnUsed
            PinchValveBypass
            DSPSetup
            DSPReset
            ChannelHighLow
            ExternalPinchValve
            DeflatePinchValve
            ExternalTriggerLed
            Port1MultiSampler
            Port2MultiSampler
            BeadsPinchValve
        End Enum

        Public name As String
        Public Visible As Boolean
        Public location As Point
        Public type As DI_Type

        Public Sub New(name As String, visible As Boolean, location As Point, type As DI_Type)
            Me.location = location
            Configure(name, visible, type)
        End Sub

        Public Sub Configure(name As String, visible As Boolean, type As DI_Type)
            Me.name = name
            Me.Visible = visible
            Me.type = type
        End Sub
    End Class

    Public Module DigitalOutputsExtension
        ''' <summary>
        ''' The output at index i of a preset's digital outputs (the list form some presets use).
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function Item(outputs As digitalOutput(), i As Integer) As digitalOutput
            Return outputs(i)
        End Function
    End Module

    ''' <summary>
    ''' The ranges in which the sensor readings of a measurement count as healthy.
    ''' </summary>
    <Serializable>
    Public Class SensorHealthLimits
        <Serializable>
        Public Class SensorLimit
            Public minValue As Double
            Public maxValue As Double
            Public Sub New(min As Double, max As Double)
                minValue = min
                maxValue = max
            End Sub
        End Class

        Public DetectorNoiseLevel As New SensorLimit(0, 30)
        Public PressureAbs As New SensorLimit(0, 1500)
        Public PressureDiff As New SensorLimit(-6, 700)
        Public SheathTemp As New SensorLimit(0, 40)
        Public SystemTemp As New SensorLimit(0, 50)
        Public IntRecharge As New SensorLimit(-1, 2500)
        Public ExtSupplyPowerVoltage As New SensorLimit(11, 15)
    End Class

    <Serializable>
    Public Class CytoSelectorTray
        Public Name As String
        Public Number As Integer
        Public Sub New(name As String, number As Integer, a As Integer, b As Integer, c As Integer, Optional d As Integer = 0)
            Me.Name = name
            Me.Number = number
        End Sub
    End Class

    <Serializable>
    Public Class StainingModuleSettings
        Public PrimeSeconds, DyeAmount, MixDutyCycle, IncubateSeconds, FlushSeconds1, FlushSeconds2, FlushSeconds3, FlushSeconds4, FlushSeconds5 As Integer
    End Class

    <Serializable>
    Public Class BeadsModuleOptionsT
        Public InsertMuL, TransportToInjectorNumMagnets, ReverseTransportNumMagnets As Integer
    End Class

    <Serializable>
    Public Class NewMultiSamplerSettings
        Public PortCount, SelectedPort As Integer
        Public IsUpwardsLooking As Boolean
        Public Ports As List(Of InternalMultiSamplerSettingsPortInfo)
        Public Sub New(portCount As Integer, selectedPort As Integer, isUpwardsLooking As Boolean, internalPortInfo As List(Of InternalMultiSamplerSettingsPortInfo))
            Me.PortCount = portCount
            Me.SelectedPort = selectedPort
            Me.IsUpwardsLooking = isUpwardsLooking
            Ports = internalPortInfo
        End Sub
    End Class

    <Serializable>
    Public Class InternalMultiSamplerSettingsPortInfo
        Public PortNumber As Integer
        Public PortDesciption As String
        Public DefaultFlushDuration, DefaultFlushLength As TimeSpan
        Public Sub New(PortNumber As Integer, PortDesciption As String, defaultFlushDuration As TimeSpan, defaultFlushLength As TimeSpan)
            Me.PortNumber = PortNumber
            Me.PortDesciption = PortDesciption
            Me.DefaultFlushDuration = defaultFlushDuration
            Me.DefaultFlushLength = defaultFlushLength
        End Sub
    End Class

    <Serializable>
    Public Class LowerTabs
        Public Tabs As Integer
        Public Sub New(tabs As Integer)
            Me.Tabs = tabs
        End Sub
    End Class

    Public Enum BackflushTimeModeType
        Automatic
    End Enum

    Public Enum IoExpanderType As Byte
        None
    End Enum

End Namespace

Namespace CytoSettings.PIC

    <Serializable>
    Public Class CytoSelector_settings
        Public Enum MotorPolarity_t
            NORMAL
            REVERSED
        End Enum
        Public Trays As CytoSelectorTray()
        Public MotorPolarity As MotorPolarity_t
        Public Sub New(trays As CytoSelectorTray())
            Me.Trays = trays
        End Sub
    End Class

    <Serializable>
    Public Class MultiSampler_settings
        <Serializable>
        Public Class Pump
            Public Name As String
            Public Sub New(id As Integer, a As Double, b As Double, c As Double, name As String)
                Me.Name = name
            End Sub
        End Class
        <Serializable>
        Public Class PinchValve
            Public Enum NormallyPosition
                NormallyClosed
                NormallyOpen
            End Enum
            Public Name As String
            Public Position As NormallyPosition
            Public Sub New(id As Integer, pin As Integer, a As Double, position As NormallyPosition, name As String)
                Me.Position = position
                Me.Name = name
            End Sub
        End Class
        Public Valves As PinchValve()
        Public PumpSea, PumpSoap As Pump
        Public Sub New(valves As PinchValve(), pumpSea As Pump, pumpSoap As Pump)
            Me.Valves = valves
            Me.PumpSea = pumpSea
            Me.PumpSoap = pumpSoap
        End Sub
    End Class

End Namespace
