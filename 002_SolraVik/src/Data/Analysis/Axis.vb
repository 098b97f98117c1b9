Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel

Namespace Data.Analysis

    ''' <summary>
    ''' A value taken from each particle (one parameter of one channel, or the ratio of two),
    ''' shown on a plot axis and used by gates.
    ''' </summary>
    <Serializable>
    Public MustInherit Class Axis
        Public Property isLog As Boolean

        Public MustOverride ReadOnly Property Name As String
        Public MustOverride ReadOnly Property CytoSettings As SolraVikSetting
        Public MustOverride Function GetValue(p As Particle) As Single
        ''' <summary>True when both axes take the same value from a particle.</summary>
        Protected MustOverride Function SameValueAs(other As Axis) As Boolean

        ''' <summary>The value of every particle of the file, by particle index.</summary>
        Public Function GetValues(dfw As DataFileWrapper) As Single()
            Return dfw.SplittedParticles.Select(Function(p) GetValue(p)).ToArray()
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function

        Public Shared Operator =(a As Axis, b As Axis) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Return a.SameValueAs(b)
        End Operator

        Public Shared Operator <>(a As Axis, b As Axis) As Boolean
            Return Not a = b
        End Operator
    End Class

    <Serializable>
    Public Class SingleAxis
        Inherits Axis

        Private ReadOnly _channel As ChannelWrapper
        Private ReadOnly _parameter As ChannelData.ParameterSelector
        Private ReadOnly _cytoSettings As SolraVikSetting

        Public Sub New(channel As ChannelWrapper, parameter As ChannelData.ParameterSelector, cytoSettings As SolraVikSetting)
            _channel = channel
            _parameter = parameter
            _cytoSettings = cytoSettings
        End Sub

        Public ReadOnly Property Channel As ChannelWrapper
            Get
                Return _channel
            End Get
        End Property

        Public ReadOnly Property Parameter As ChannelData.ParameterSelector
            Get
                Return _parameter
            End Get
        End Property

        Public Overrides ReadOnly Property CytoSettings As SolraVikSetting
            Get
                Return _cytoSettings
            End Get
        End Property

        ''' <summary>
        ''' Parameter, unit and channel, as the application names its special plots: "Total  FWS L",
        ''' "Maximum [mV] FWS L". The parameters that are a sample of the pulse are in mV.
        ''' </summary>
        Public Overrides ReadOnly Property Name As String
            Get
                Dim unit As String = ""
                Select Case _parameter
                    Case ChannelData.ParameterSelector.Maximum, ChannelData.ParameterSelector.Average, ChannelData.ParameterSelector.Minimum, ChannelData.ParameterSelector.First, ChannelData.ParameterSelector.Last
                        unit = "[mV]"
                End Select
                Return ChannelData.ParameterNames(_parameter) & " " & unit & " " & _channel.ChannelInfo.name
            End Get
        End Property

        Public Overrides Function GetValue(p As Particle) As Single
            ' A hardware channel reads its own hardware data: its ID is its place in the list of the mode it was taken in.
            Return If(_channel.IsHWChannel, p.ChannelData_Hardware(_channel.HW_channel_id), p.ChannelData(_channel.ID))(_parameter)
        End Function

        Protected Overrides Function SameValueAs(other As Axis) As Boolean
            Dim o = TryCast(other, SingleAxis)
            Return o IsNot Nothing AndAlso o._parameter = _parameter AndAlso o._channel.ID = _channel.ID AndAlso o._channel.ChannelInfo.name = _channel.ChannelInfo.name
        End Function
    End Class

    ''' <summary>The value of the numerator axis divided by that of the denominator axis.</summary>
    <Serializable>
    Public Class RatioAxis
        Inherits Axis

        Private ReadOnly _num As SingleAxis
        Private ReadOnly _den As SingleAxis

        Public Sub New(numerator As SingleAxis, denominator As SingleAxis)
            _num = numerator
            _den = denominator
        End Sub

        Public Sub New(chNum As ChannelWrapper, parNum As ChannelData.ParameterSelector, chDen As ChannelWrapper, parDen As ChannelData.ParameterSelector, cytoSettings As SolraVikSetting)
            Me.New(New SingleAxis(chNum, parNum, cytoSettings), New SingleAxis(chDen, parDen, cytoSettings))
        End Sub

        Public ReadOnly Property AxisNumerator As SingleAxis
            Get
                Return _num
            End Get
        End Property

        Public ReadOnly Property AxisDenominator As SingleAxis
            Get
                Return _den
            End Get
        End Property

        Public Overrides ReadOnly Property CytoSettings As SolraVikSetting
            Get
                Return _num.CytoSettings
            End Get
        End Property

        Public Overrides ReadOnly Property Name As String
            Get
                Return _num.Name & " / " & _den.Name
            End Get
        End Property

        Public Overrides Function GetValue(p As Particle) As Single
            Return _num.GetValue(p) / _den.GetValue(p)
        End Function

        Protected Overrides Function SameValueAs(other As Axis) As Boolean
            Dim o = TryCast(other, RatioAxis)
            Return o IsNot Nothing AndAlso o._num = _num AndAlso o._den = _den
        End Function
    End Class
End Namespace
