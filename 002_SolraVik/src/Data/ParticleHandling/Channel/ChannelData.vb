Imports SolraVik.CytoSettings

Namespace Data.ParticleHandling.Channel

    ''' <summary>
    ''' Pulse shape of one channel of one particle, with the parameters computed from it. The
    ''' values of ParameterSelector are stored in data files and workspaces: keep their order.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class ChannelData

        Public Enum ParameterSelector
            Length = 0
            Total = 1
            Maximum = 2
            Average = 3
            Inertia = 4
            CentreOfGravity = 5
            FillFactor = 6
            Asymmetry = 7
            NumberOfCells = 8
            SampleLength = 9
            TimeOfArrival = 10
            First = 11
            Last = 12
            Minimum = 13
            SWSCovariance = 14
            ' Names used by the application for the same values
            Width = Length
            IntegratedValue = Total
            Area = Total
            PeakValue = Maximum
            Height = Maximum
            p_Max = Maximum
        End Enum

        Public Shared ParameterNames As String() = {"Length", "Total", "Maximum", "Average", "Inertia", "Center of gravity", "Fill factor", "Asymmetry", "Number of cells", "Sample Length", "Time of Arrival", "First", "Last", "Minimum", "SWS covariance"}

        Public Shared LegacySmooth As Boolean = False
        Public Shared DO_NOT_CACHE_PULSE_SHAPES As Boolean = False

        Protected Friend _channelInformation As CytoSettings.channel
        Protected Friend _cytosettings As SolraVikSetting
        Private ReadOnly _timeOfArrival As Single
        Private _parameters As Single()
        ''' <summary>Set by the particle: the SWS channel the covariance parameter is taken against.</summary>
        Friend SwsChannel As ChannelData

        Public Sub New(cytoSettings As SolraVikSetting, timeOfArrival As Single)
            _cytosettings = cytoSettings
            _timeOfArrival = timeOfArrival
        End Sub

        Public MustOverride ReadOnly Property Data As Single()
        Public MustOverride ReadOnly Property Data_mV_unsmoothed As Single()

        Public Overridable ReadOnly Property Information As CytoSettings.channel
            Get
                Return _channelInformation
            End Get
        End Property

        ''' <summary>Seconds since the start of acquisition.</summary>
        Public ReadOnly Property TimeOfArrival As Single
            Get
                Return _timeOfArrival
            End Get
        End Property

        Default Public Overridable ReadOnly Property Parameter(k As ParameterSelector) As Single
            Get
                If _parameters Is Nothing Then
                    ReDim _parameters(ParameterNames.Length - 1)
                    For i = 0 To _parameters.Length - 1
                        _parameters(i) = Single.NegativeInfinity
                    Next
                End If
                If Single.IsNegativeInfinity(_parameters(k)) Then _parameters(k) = GetParameter(k, Data, _parameters)
                Return _parameters(k)
            End Get
        End Property

        Public Shared Function getParameterFromName(name As String) As ParameterSelector
            Dim i = Array.IndexOf(ParameterNames, name)
            If i < 0 Then Throw New ArgumentException(String.Format("Unknown parameter '{0}'", name))
            Return CType(i, ParameterSelector)
        End Function

        ''' <summary>
        ''' Computes parameter k of the pulse in data. Lengths and positions are in samples, levels
        ''' in mV. cache is the caller's parameter cache (unused here, kept for the callers).
        ''' </summary>
        Protected Function GetParameter(k As ParameterSelector, data As Single(), cache As Single()) As Single
            Dim n = data.Length
            If k = ParameterSelector.SampleLength Then Return n
            If k = ParameterSelector.TimeOfArrival Then Return _timeOfArrival
            If n = 0 Then Return 0
            Dim max = data.Max(), min = data.Min(), total As Double = 0, moment As Double = 0
            For i = 0 To n - 1
                total += data(i)
                moment += i * data(i)
            Next
            Dim cg As Double = If(total <> 0, moment / total, (n - 1) / 2.0)
            Select Case k
                Case ParameterSelector.Length
                    ' Samples at or above half the maximum (full width at half maximum)
                    Return data.Count(Function(v) v >= max / 2)
                Case ParameterSelector.Total : Return CSng(total)
                Case ParameterSelector.Maximum : Return max
                Case ParameterSelector.Average : Return CSng(total / n)
                Case ParameterSelector.Minimum : Return min
                Case ParameterSelector.First : Return data(0)
                Case ParameterSelector.Last : Return data(n - 1)
                Case ParameterSelector.CentreOfGravity : Return CSng(cg)
                Case ParameterSelector.Inertia
                    ' Second moment around the centre of gravity, relative to the sample length
                    If total = 0 Then Return 0
                    Dim m2 As Double = 0
                    For i = 0 To n - 1
                        m2 += data(i) * (i - cg) ^ 2
                    Next
                    Return CSng(m2 / total / (n * n))
                Case ParameterSelector.FillFactor
                    Return If(max = 0, 0, CSng(total / (max * n)))
                Case ParameterSelector.Asymmetry
                    Return CSng(Math.Abs(cg - (n - 1) / 2.0) / n)
                Case ParameterSelector.NumberOfCells
                    ' Peaks rising above half the maximum, separated by dips below it
                    Dim cells = 0, above = False
                    For i = 0 To n - 1
                        If Not above AndAlso data(i) >= max / 2 AndAlso max > 0 Then cells += 1
                        above = data(i) >= max / 2
                    Next
                    Return cells
                Case ParameterSelector.SWSCovariance
                    If SwsChannel Is Nothing Then Return 0
                    Dim sws = SwsChannel.Data
                    Dim m = Math.Min(n, sws.Length)
                    If m = 0 Then Return 0
                    Dim meanA = data.Take(m).Average(), meanB = sws.Take(m).Average(), cov As Double = 0
                    For i = 0 To m - 1
                        cov += (data(i) - meanA) * (sws(i) - meanB)
                    Next
                    Return CSng(cov / m)
            End Select
            Throw New ArgumentException(String.Format("Unknown parameter '{0}'", k))
        End Function

        ''' <summary>Three-point moving average; the edge samples are kept.</summary>
        Protected Function SmoothData(d As Single()) As Single()
            Dim r(d.Length - 1) As Single
            For i = 0 To d.Length - 1
                If i = 0 OrElse i = d.Length - 1 Then
                    r(i) = d(i)
                Else
                    r(i) = (d(i - 1) + d(i) + d(i + 1)) / 3
                End If
            Next
            Return r
        End Function

        ''' <summary>Five-point moving average over the samples in range.</summary>
        Protected Function LegacySmoothData(d As Single()) As Single()
            Dim r(d.Length - 1) As Single
            For i = 0 To d.Length - 1
                Dim a = Math.Max(0, i - 2), b = Math.Min(d.Length - 1, i + 2), s As Single = 0
                For j = a To b
                    s += d(j)
                Next
                r(i) = s / (b - a + 1)
            Next
            Return r
        End Function

        Public Overrides Function ToString() As String
            If _channelInformation Is Nothing Then Return MyBase.ToString()
            Return _channelInformation.name
        End Function
    End Class
End Namespace
