Namespace CytoSettings

    ''' <summary>
    ''' The kind of signal a channel carries, read from its name (see channel.NameToChannelType).
    ''' The numbers count: the application's default dot plots name FWS, SWS, FL Red, FL Orange and
    ''' FL Yellow as 1, 4, 5, 6 and 7.
    ''' </summary>
    Public Enum ChannelTypesEnum
        Other = 0
        FWS = 1
        FWSL = 2
        FWSR = 3
        SWS = 4
        FLRed = 5
        FLOrange = 6
        FLYellow = 7
        FL
        SideScat
        Polarized
        Left
        Image
        Length
        Event_Length
        Curvature
        ''' <summary>The total (red) fluorescence the statistics sum per set: the FL Red channel (see SolraVikSetting.getChannellistItemByType).</summary>
        TotalFluorescence
    End Enum

    ''' <summary>
    ''' Which channels a settings object lists: the user's view (FWS left and right joined into FWS and
    ''' Curvature, dual focus channels split in halves, high/low sensitivity pairs joined), or every
    ''' visible hardware channel as it is.
    ''' </summary>
    Public Enum ChannelAccessMode
        User
        Optical_debugging
    End Enum

    Public Enum LineTypeEnum
        StraightLine
        stripe
    End Enum

    Public Enum PMTOptionsEnum
        None
        Pico_Plankton_C
        AdjustablePMTs_seperateHighLowPMTS
    End Enum

    ''' <summary>
    ''' One detector channel of an instrument: its name, hardware address, colour and PMT options.
    ''' </summary>
    <Serializable>
    Public Class channel

        Public Enum LaserColorEnum
            Blue488
            Red642
        End Enum

        Public name As String
        Public color As Color
        Public visible As Boolean = True
        Public HardwareAddress As Integer
        Public PMTLevel_id As Integer
        Public hasI2CPMTLevel As Boolean
        Public lowcheckID As Integer
        Public hasLowCheck As Boolean
        Public Attenuator As Integer
        Public highsensitivity As Boolean
        Public DualFocus As Boolean
        Public LaserColor As LaserColorEnum = LaserColorEnum.Blue488
        Public SolraVikOpticalUnitProperty As PMTOptionsEnum
        Public SyncPulseValue As Short
        Public Calibration As New Calibration.ChannelCalibration(1, 1)

        ''' <summary>
        ''' Positions in the settings' channels array, set when the channel list is built: of the high
        ''' and of the low sensitivity channel of this channel's HS/LS pair, else both its own.
        ''' </summary>
        Friend HFIndex As Integer = -1, LFIndex As Integer = -1

        Public Sub New(name As String, color As Color)
            Me.name = name
            Me.color = color
        End Sub

        Public Sub New(name As String, color As Color, pmtLevelId As Integer, lowCheckId As Integer, attenuator As Integer)
            Me.New(name, color)
            SetPMT(pmtLevelId, lowCheckId, attenuator)
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color)
            Me.New(name, color)
            Me.HardwareAddress = hardwareAddress
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color, visible As Boolean)
            Me.New(name, hardwareAddress, color)
            Me.visible = visible
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color, visible As Boolean, highsensitivity As Boolean)
            Me.New(name, hardwareAddress, color, visible)
            Me.highsensitivity = highsensitivity
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color, visible As Boolean, pmtLevelId As Integer)
            Me.New(name, hardwareAddress, color, visible)
            SetPMT(pmtLevelId, 0, 0)
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color, visible As Boolean, pmtLevelId As Integer, highsensitivity As Boolean)
            Me.New(name, hardwareAddress, color, visible, pmtLevelId)
            Me.highsensitivity = highsensitivity
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color, visible As Boolean, pmtLevelId As Integer, lowCheckId As Integer, attenuator As Integer)
            Me.New(name, hardwareAddress, color, visible)
            SetPMT(pmtLevelId, lowCheckId, attenuator)
        End Sub

        Public Sub New(name As String, hardwareAddress As Integer, color As Color, visible As Boolean, pmtLevelId As Integer, lowCheckId As Integer, attenuator As Integer, highsensitivity As Boolean)
            Me.New(name, hardwareAddress, color, visible, pmtLevelId, lowCheckId, attenuator)
            Me.highsensitivity = highsensitivity
        End Sub

        Private Sub SetPMT(pmtLevelId As Integer, lowCheckId As Integer, attenuator As Integer)
            PMTLevel_id = pmtLevelId
            hasI2CPMTLevel = pmtLevelId > 0
            lowcheckID = lowCheckId
            hasLowCheck = lowCheckId > 0
            Me.Attenuator = attenuator
        End Sub

        Public Overridable ReadOnly Property Description As String
            Get
                Return name
            End Get
        End Property

        Public Overridable ReadOnly Property HF_HardwareChannelIndex As Integer
            Get
                Return HFIndex
            End Get
        End Property

        Public Overridable ReadOnly Property LF_HardwareChannelIndex As Integer
            Get
                Return LFIndex
            End Get
        End Property

        Public ReadOnly Property Channel_Type As ChannelTypesEnum
            Get
                Return NameToChannelType(name)
            End Get
        End Property

        Public ReadOnly Property LaserColorName As String
            Get
                Return If(LaserColor = LaserColorEnum.Red642, "red laser", "blue laser")
            End Get
        End Property

        ''' <summary>
        ''' The channel type a channel name stands for: "FWS L", "FL Red HS", "Fl Orange" …
        ''' </summary>
        Public Shared Function NameToChannelType(name As String) As ChannelTypesEnum
            Dim n As String = name.ToUpperInvariant()
            If n = "FWS L" Then Return ChannelTypesEnum.FWSL
            If n = "FWS R" Then Return ChannelTypesEnum.FWSR
            If n.StartsWith("FWS") Then Return ChannelTypesEnum.FWS
            If n.StartsWith("CURVATURE") Then Return ChannelTypesEnum.Curvature
            If n.Contains("SWS") Then Return ChannelTypesEnum.SWS
            If n.Contains("POLARIZED") Then Return ChannelTypesEnum.Polarized
            If n.Contains("RED") Then Return ChannelTypesEnum.FLRed
            If n.Contains("ORANGE") Then Return ChannelTypesEnum.FLOrange
            If n.Contains("YELLOW") Then Return ChannelTypesEnum.FLYellow
            If n.StartsWith("FL") Then Return ChannelTypesEnum.FL
            Return ChannelTypesEnum.Other
        End Function

    End Class

End Namespace
