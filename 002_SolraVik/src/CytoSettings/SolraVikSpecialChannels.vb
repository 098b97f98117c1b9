' Defines channels that are not read directly from one hardware input but derived from others, all
' sharing an abstract base that adds a VirtualChannelType to channel. Two subclasses keep a pair
' of HF and LF channels and build their display name at construction from the base name's channel
' type and the sensitivity and laser color of one of the pair. They also answer hardware index
' queries from that pair. The dual-focus subclass keeps one hardware index and a left or right
' suffix, while the FWS and curvature subclasses keep left and right FWS indexes under fixed
' names. ChannelWrapper reads VirtualType to decide how to treat each of them.
Option Explicit On

Namespace CytoSettings

    ''' <summary>
    ''' Base for every derived channel; subclasses must supply Description, and the virtual type is
    ''' set once by the constructor and only read afterwards.
    ''' </summary>
    <Serializable()> Public MustInherit Class VirtualChannelInfo
        Inherits channel

        ''' <summary>
        ''' Each concrete subclass passes exactly one of these to the base constructor, except the
        ''' dual-focus class, which accepts either side.
        ''' </summary>
        <Serializable()> Enum VirtualChannelType
            FWS_L_plus_R
            Curvature_L_div_R
            DualFocusLeft
            DualFocusRight
            HF_plus_LF_Summed
            LF_Filtered
        End Enum

        Private _virtualType As VirtualChannelType
        Public MustOverride Overrides ReadOnly Property Description As String

        Sub New(ByVal ChannelName As String, ByVal color As System.Drawing.Color, ByVal Vtype As VirtualChannelType)
            MyBase.New(ChannelName, color)
            _virtualType = Vtype
        End Sub

        ''' <summary>
        ''' Read by ChannelWrapper's constructor to detect LF-filtered channels and by its
        ''' VirtualChannelType property.
        ''' </summary>
        Public ReadOnly Property VirtualType As VirtualChannelType
            Get
                Return _virtualType
            End Get
        End Property
    End Class
    <Serializable()> Public Class VirtualHFSummedChannelInfo
        Inherits VirtualChannelInfo
        Private _HFChannel As channel
        Private _LFChannel As channel

        Sub New(ChannelName As String, color As System.Drawing.Color, HFChannel As channel, LFChannel As channel)
            ' The name is built by a shared function inside the base constructor call, because in
            ' Visual Basic MyBase.New must be the first statement and cannot follow instance code.
            MyBase.New(BuildHFSummedChannelName(ChannelName, HFChannel, LFChannel), color, VirtualChannelInfo.VirtualChannelType.HF_plus_LF_Summed)
            _HFChannel = HFChannel
            _LFChannel = LFChannel
        End Sub

        Public Overrides ReadOnly Property HF_HardwareChannelIndex As Integer
            Get
                Return _LFChannel.HF_HardwareChannelIndex
            End Get
        End Property

        Public Overrides ReadOnly Property LF_HardwareChannelIndex As Integer
            Get
                Return _HFChannel.LF_HardwareChannelIndex
            End Get
        End Property

        Public ReadOnly Property HFChannelInfo() As channel
            Get
                Return _HFChannel
            End Get
        End Property

        Public ReadOnly Property LFChannelInfo() As channel
            Get
                Return _LFChannel
            End Get
        End Property

        ''' <summary>
        ''' Returns the built name stored by the base, not the ChannelName argument.
        ''' </summary>
        Overrides ReadOnly Property Description As String
            Get
                Return MyBase.name
            End Get
        End Property


        ''' <summary>
        ''' Starts from the channel type parsed from baseName, and appends -HS or -LS only when
        ''' hfC's optical unit is Pico_Plankton_C or the separate high/low PMT option; it then adds
        ''' hfC's laser color name. For example, a high-sensitivity channel on one of those units
        ''' yields the type name, then -HS, then " by " and the laser color name.
        ''' </summary>
        Private Shared Function BuildHFSummedChannelName(baseName As String, hfC As channel, lfC As channel) As String
            Dim BaseChType As ChannelTypesEnum = channel.NameToChannelType(baseName)
            Dim Result As String = BaseChType.ToString()
            If hfC.SolraVikOpticalUnitProperty = PMTOptionsEnum.Pico_Plankton_C Or hfC.SolraVikOpticalUnitProperty = PMTOptionsEnum.AdjustablePMTs_seperateHighLowPMTS Then
                If hfC.highsensitivity Then
                    Result += "-HS"
                Else
                    Result += "-LS"
                End If
            End If
            Return Result + " by " + hfC.LaserColorName
        End Function
    End Class

    <Serializable()> Public Class VirtualLFFilteredChannelInfo
        Inherits VirtualChannelInfo
        Private _HFChannel As channel
        Private _LFChannel As channel

        Sub New(ChannelName As String, color As System.Drawing.Color, HFChannel As channel, LFChannel As channel)
            MyBase.New(BuildLFFilteredChannelName(ChannelName, HFChannel, LFChannel), color, VirtualChannelInfo.VirtualChannelType.LF_Filtered)
            _HFChannel = HFChannel
            _LFChannel = LFChannel
        End Sub

        Public Overrides ReadOnly Property HF_HardwareChannelIndex As Integer
            Get
                Return _LFChannel.HF_HardwareChannelIndex
            End Get
        End Property

        Public Overrides ReadOnly Property LF_HardwareChannelIndex As Integer
            Get
                Return _HFChannel.LF_HardwareChannelIndex
            End Get
        End Property

        Public ReadOnly Property HFChannelInfo() As channel
            Get
                Return _HFChannel
            End Get
        End Property

        Public ReadOnly Property LFChannelInfo() As channel
            Get
                Return _LFChannel
            End Get
        End Property

        Overrides ReadOnly Property Description As String
            Get
                Return MyBase.name
            End Get
        End Property


        ''' <summary>
        ''' Same naming rule as the HF-summed builder, but the optical unit, sensitivity and laser
        ''' color are all read from lfC.
        ''' </summary>
        Private Shared Function BuildLFFilteredChannelName(baseName As String, hfC As channel, lfC As channel) As String
            Dim BaseChType As ChannelTypesEnum = channel.NameToChannelType(baseName)
            Dim Result As String = BaseChType.ToString()
            If lfC.SolraVikOpticalUnitProperty = PMTOptionsEnum.Pico_Plankton_C Or lfC.SolraVikOpticalUnitProperty = PMTOptionsEnum.AdjustablePMTs_seperateHighLowPMTS Then
                If lfC.highsensitivity Then
                    Result += "-HS"
                Else
                    Result += "-LS"
                End If
            End If
            Return Result + " by " + lfC.LaserColorName
        End Function
    End Class

    <Serializable()> Public Class VirtualDualFocusChannelInfo
        Inherits VirtualChannelInfo
        Private _HWChannelIndex As Integer

        ''' <summary>
        ''' baseChannelName is passed ByRef but only read; DualFocusLeft appends " left" and every
        ''' other value appends " right" before the type is checked.
        ''' </summary>
        Sub New(ByRef baseChannelName As String, ByVal color As Drawing.Color, ByVal leftOrRight As VirtualChannelType, ByVal HWChannelIndex As Integer)
            ' Mended: the left half was named " right" and the right half " left".
            MyBase.New(If(leftOrRight = VirtualChannelInfo.VirtualChannelType.DualFocusLeft, baseChannelName & " left", baseChannelName & " right"), color, vtype:=leftOrRight)
            'Check virtual channel type
            If Not leftOrRight = VirtualChannelInfo.VirtualChannelType.DualFocusLeft And
                              Not leftOrRight = VirtualChannelInfo.VirtualChannelType.DualFocusRight Then
                Throw New NotImplementedException("Trying to create an invalid channel")
            End If
            _HWChannelIndex = HWChannelIndex
            Me.LaserColor = Me.LaserColor
        End Sub

        Public ReadOnly Property HWChannelIndex As Integer
            Get
                Return _HWChannelIndex
            End Get
        End Property

        Overrides ReadOnly Property Description As String
            Get
                Return MyBase.name
            End Get
        End Property
    End Class

    <Serializable()> Public Class VirtualFWSCurvatureChannelInfo
        Inherits VirtualChannelInfo

        Private _FWSLChannelIndex As Integer
        Private _FWSRChannelIndex As Integer

        ''' <summary>
        ''' Combines the left and right FWS channels identified by these indexes; the name is always
        ''' FWS and the color black.
        ''' </summary>
        Sub New(ByVal FWSLChannelIndex As Integer, ByVal FWSRChannelIndex As Integer)
            MyBase.New("FWS", System.Drawing.Color.Black, VirtualChannelInfo.VirtualChannelType.FWS_L_plus_R)
            _FWSLChannelIndex = FWSLChannelIndex
            _FWSRChannelIndex = FWSRChannelIndex
        End Sub

        ReadOnly Property FWSL As Integer
            Get
                Return _FWSLChannelIndex
            End Get
        End Property

        ReadOnly Property FWSR As Integer
            Get
                Return _FWSRChannelIndex
            End Get
        End Property

        Overrides ReadOnly Property Description As String
            Get
                Return "FWS"
            End Get
        End Property
    End Class

    <Serializable()> Public Class VirtualCurvatureChannelInfo
        Inherits VirtualChannelInfo

        Private _FWSLChannelIndex As Integer
        Private _FWSRChannelIndex As Integer

        ''' <summary>
        ''' Stores the same pair of indexes as the FWS class, but is typed Curvature_L_div_R, named
        ''' Curvature and colored purple.
        ''' </summary>
        Sub New(ByVal FWSLChannelIndex As Integer, ByVal FWSRChannelIndex As Integer)
            MyBase.New("Curvature", System.Drawing.Color.Purple, VirtualChannelInfo.VirtualChannelType.Curvature_L_div_R)
            _FWSLChannelIndex = FWSLChannelIndex
            _FWSRChannelIndex = FWSRChannelIndex
        End Sub

        ReadOnly Property FWSL As Integer
            Get
                Return _FWSLChannelIndex
            End Get
        End Property

        ReadOnly Property FWSR As Integer
            Get
                Return _FWSRChannelIndex
            End Get
        End Property

        Overrides ReadOnly Property Description As String
            Get
                Return "Curvature"
            End Get
        End Property
    End Class

End Namespace
