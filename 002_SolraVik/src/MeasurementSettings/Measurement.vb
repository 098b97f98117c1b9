Imports System.ComponentModel
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling.Channel

Namespace MeasurementSettings

    ''' <summary>How the 16-bit detector level was reduced to the byte stored per sample.</summary>
    Public Enum LogConversion
        OriginalLog
        Decade16_3bLog
        Linear8Bit_low
        Linear8Bit_shifted_1
        Linear8Bit_shifted_2
        Linear8Bit_shifted_3
        Linear8Bit_shifted_4
        Linear8Bit_shifted_5
        Linear8Bit_shifted_6
        Linear8Bit_shifted_7
        Linear8Bit_high
    End Enum

    Public Enum ArrivalTimeExportMode
        Relative
        TimeOfDay
        DateTime
    End Enum

    Public Enum SmartTriggerCombinationT
        SmartTriggerAnd
        SmartTriggerOr
    End Enum

    ''' <summary>The settings a measurement was started with, saved in the data file.</summary>
    <Serializable()>
    Public Class Measurement
        Private _blockSize As Integer
        Private _iifCheck As Boolean
        Private _samplePompSpeed As Double
        Private _triggerChannel As String
        Private _userRemarks As String

        ''' <summary>Samples per channel in one block read from the instrument.</summary>
        <DisplayName("Block size"), Category("Measurement"), Data.DataBase.Attributes.InVisibleInDBControl(True)>
        Public Property BlockSize As Integer
            Get
                Return _blockSize
            End Get
            Set(value As Integer)
                _blockSize = value
            End Set
        End Property

        <DisplayName("Imaging"), Category("Measurement")>
        Public Property IIFCheck As Boolean
            Get
                Return _iifCheck
            End Get
            Set(value As Boolean)
                _iifCheck = value
            End Set
        End Property

        ''' <summary>Sample flow in µL/s.</summary>
        <DisplayName("Flow rate (µL/s)"), Category("Measurement"), Data.DataBase.Attributes.Format("0.00")>
        Public Property SamplePompSpeed As Double
            Get
                Return _samplePompSpeed
            End Get
            Set(value As Double)
                _samplePompSpeed = value
            End Set
        End Property

        ''' <summary>Name of the channel triggered on.</summary>
        <DisplayName("Trigger channel"), Category("Measurement")>
        Public Property TriggerChannel As String
            Get
                Return _triggerChannel
            End Get
            Set(value As String)
                _triggerChannel = value
            End Set
        End Property

        <DisplayName("User remarks"), Category("Measurement")>
        Public Property UserRemarks As String
            Get
                Return _userRemarks
            End Get
            Set(value As String)
                _userRemarks = value
            End Set
        End Property

        Public CytoSettings As SolraVikSetting
        Public TabName As String
        Public SaveTextbox As String
        ''' <summary>Conversion used for each hardware channel (index as CytoSettings.channels).</summary>
        Public ChannelDataConversion As LogConversion()
        Public SegmentedDatafile As Boolean
        ''' <summary>Trigger level in ADC units of the trigger channel.</summary>
        Public TriggerLevel1e As Integer
        ''' <summary>Per hardware channel: was it a trigger channel.</summary>
        Public TriggerChannelArray As Boolean()
        Public SelectableHighLowChannelsOnHighArray As Boolean()
        ''' <summary>Per low-check ID: channel measured at low sensitivity.</summary>
        Public LowCheck As Boolean()
        ''' <summary>Per PMT level ID: sensitivity level set.</summary>
        Public PMTlevels As Integer()
        ''' <summary>Seconds to wait for a full block before it is read anyway.</summary>
        Public MaxTimeOut As Integer
        Public SmartTriggeringEnabled As Boolean
        Public SmartTriggerSettings As SmartTriggerSettings()
        Public PreSiftSettings As PreSiftSetting()
        Public CytoSelector As Boolean
        Public CytoSelectorTrayID As Integer
        Public CytoSelectorEnabledTraysIDs As New List(Of Integer)
        Public IIFuseSmartGrid As Boolean
        Public IIFParameters As New IIFParameters
        Public ExportSettings As New ExportSettings

        <Browsable(False)>
        Public ReadOnly Property BlockSize_str As String
            Get
                Return String.Format("{0} samples", BlockSize)
            End Get
        End Property

        ''' <summary>Memory of one block, in samples per channel.</summary>
        Public Function getMemorySize() As Integer
            Return BlockSize
        End Function

        Public Function getTriggerLevel1mV(Optional cs As SolraVikSetting = Nothing) As Single
            If cs Is Nothing Then cs = CytoSettings
            Return CSng(TriggerLevel1e * cs.triggerlevelConstant + cs.triggerlevelOffset)
        End Function

        Public Function getTriggerChannels() As List(Of channel)
            Dim res As New List(Of channel)
            If TriggerChannelArray Is Nothing Then Return res
            For i = 0 To Math.Min(TriggerChannelArray.Length, CytoSettings.channels.Length) - 1
                If TriggerChannelArray(i) Then res.Add(CytoSettings.channels(i))
            Next
            Return res
        End Function

        ''' <summary>Per hardware channel of cs: was its high-sensitivity output selected.</summary>
        Public Function getSelectableHighLowChannelsonHigh(cs As SolraVikSetting) As Boolean()
            Dim res(cs.channels.Length - 1) As Boolean
            If SelectableHighLowChannelsOnHighArray IsNot Nothing Then
                Array.Copy(SelectableHighLowChannelsOnHighArray, res, Math.Min(res.Length, SelectableHighLowChannelsOnHighArray.Length))
            End If
            Return res
        End Function
    End Class

    ''' <summary>A particle was saved only when this parameter of this channel lay within [Minimum, Maximum].</summary>
    <Serializable()>
    Public Class SmartTriggerSettings
        Public ReadOnly ChannelIndex As Integer
        Public ReadOnly ChannelName As String
        Public ReadOnly Parameter As ChannelData.ParameterSelector
        Public ReadOnly Minimum, Maximum As Single

        Public Sub New(channel As ChannelWrapper, parameter As ChannelData.ParameterSelector, min As Single, max As Single)
            ChannelIndex = channel.ID
            ChannelName = channel.ToString()
            Me.Parameter = parameter
            Minimum = min
            Maximum = max
        End Sub

        Public Function Matches(p As Data.ParticleHandling.Particle) As Boolean
            Dim v = p.ChannelData(ChannelIndex)(Parameter)
            Return v >= Minimum AndAlso v <= Maximum
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("{0} {1}: {2} - {3}", ChannelName, ChannelData.ParameterNames(Parameter), Minimum, Maximum)
        End Function
    End Class

    ''' <summary>
    ''' A pre-selection made by the instrument before smart triggering: particles whose parameter on the
    ''' channel is at least Minimum.
    ''' </summary>
    <Serializable()>
    Public Class PreSiftSetting
        Public Channel As ChannelWrapper
        Public Parameter As ChannelData.ParameterSelector
        Public Minimum As Single
    End Class
End Namespace
