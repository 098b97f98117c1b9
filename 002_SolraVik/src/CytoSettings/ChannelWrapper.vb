' Wraps a channel object together with its position in a list and a default line style, so callers
' can draw and label it without knowing whether it is a hardware channel or a virtual one. One
' constructor takes a bare channel and marks it virtual, and the other takes an explicit hardware
' index and marks it hardware. The rest of the class only reads that state. Color, dash style and
' virtual type are derived on request from the wrapped channel and the stored line type.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Namespace CytoSettings
    <Serializable>
    Public Class ChannelWrapper
        Private _channel As channel
        Private _is_hw_channel As Boolean = False 'distinguishes between hwChannelInfo and VirtualChannelInfo objects
        Private _hw_channel_id As Integer = -1
        Private _linetype As LineTypeEnum   'default visual linetype

        Private _idInList As Integer

        ReadOnly Property ID As Integer
            Get
                Return _idInList
            End Get
        End Property

        Public Sub New(ByVal channel As channel, idInList As Integer, line As LineTypeEnum)
            _channel = channel
            Dim tempChanel As VirtualChannelInfo = TryCast(channel, VirtualChannelInfo)
            ' Only an LF-filtered virtual channel gets a hardware index here, taken from its
            ' LF_HardwareChannelIndex; every other channel passed to this constructor keeps -1.
            If (Not Object.Equals(tempChanel, Nothing) AndAlso tempChanel.VirtualType = VirtualChannelInfo.VirtualChannelType.LF_Filtered) Then
                _hw_channel_id = channel.LF_HardwareChannelIndex
            End If
            _idInList = idInList
            _linetype = line
        End Sub

        Public Sub New(ByVal hw_channel_id As Integer, idInList As Integer, channel As channel, line As LineTypeEnum)
            _channel = channel
            _is_hw_channel = True
            _hw_channel_id = hw_channel_id
            _idInList = idInList
            _linetype = line
        End Sub

        Public Overrides Function ToString As String
            Return _channel.Description
        End Function

        ReadOnly Property Description As String
            Get
                Return _channel.Description
            End Get
        End Property

        ReadOnly Property DefaultColor As Color
            Get
                ' Yellow is replaced by gold; any other channel color is returned unchanged.
                If _channel.color <> Color.Yellow Then
                    Return _channel.color
                Else
                    Return Color.Gold
                End If
            End Get
        End Property

        ReadOnly Property Channeltype As ChannelTypesEnum
            Get
                Return _channel.Channel_Type
            End Get
        End Property

        ReadOnly Property VirtualChannelType As VirtualChannelInfo.VirtualChannelType
            Get
                ' A non-hardware wrapper is expected to hold a VirtualChannelInfo, and CType
                ' throws InvalidCastException if it does not; hardware wrappers always report
                ' FWS_L_plus_R.
                If (Not Me.IsHWChannel) Then
                    Return CType(Me.ChannelInfo, VirtualChannelInfo).VirtualType
                Else
                    Return VirtualChannelInfo.VirtualChannelType.FWS_L_plus_R
                End If
            End Get
        End Property

        ReadOnly Property ChannelInfo() As channel
            Get
                Return _channel
            End Get
        End Property


        ReadOnly Property IsHWChannel() As Boolean
            Get
                Return _is_hw_channel
            End Get
        End Property

        ReadOnly Property HW_channel_id() As Integer
            Get
                Return _hw_channel_id
            End Get
        End Property

        Property DefaultLineType() As LineTypeEnum
            Get
                Return _linetype
            End Get
            Set(ByVal value As LineTypeEnum)
                _linetype = value
            End Set
        End Property

        ReadOnly Property DefaultLineTypeDashStyle() As DashStyle
            Get
                ' StraightLine maps to a solid pen, and every other line type is drawn dashed.
                If (Me.DefaultLineType = LineTypeEnum.StraightLine) Then Return DashStyle.Solid
                Return DashStyle.Dash
            End Get
        End Property

    End Class
End Namespace
