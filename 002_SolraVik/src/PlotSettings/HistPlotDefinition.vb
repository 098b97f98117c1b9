Imports SolraVik.Data.Analysis

Namespace PlotSettings

    ''' <summary>
    ''' A histogram of one axis and how it is drawn. Every setter raises settingsChanged.
    ''' </summary>
    <Serializable>
    Public Class HistPlotDefinition
        Private _axis As Axis
        Private _numberOfBins As Integer = 128
        Private _logScale As Boolean
        Private _threeSigmaRange As Boolean
        Private _cumulativeMode As Boolean
        Private _overlayNormalDistribution As Boolean

        <NonSerialized> Public Event settingsChanged()

        Public Sub New(axis As Axis)
            _axis = axis
        End Sub

        Public Sub New(other As HistPlotDefinition)
            _axis = other._axis
            _numberOfBins = other._numberOfBins
            _logScale = other._logScale
            _threeSigmaRange = other._threeSigmaRange
            _cumulativeMode = other._cumulativeMode
            _overlayNormalDistribution = other._overlayNormalDistribution
        End Sub

        Public Property Axis As Axis
            Get
                Return _axis
            End Get
            Set(value As Axis)
                _axis = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property NumberOfBins As Integer
            Get
                Return _numberOfBins
            End Get
            Set(value As Integer)
                _numberOfBins = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property LogScale As Boolean
            Get
                Return _logScale
            End Get
            Set(value As Boolean)
                _logScale = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property ThreeSigmaRange As Boolean
            Get
                Return _threeSigmaRange
            End Get
            Set(value As Boolean)
                _threeSigmaRange = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property CumulativeMode As Boolean
            Get
                Return _cumulativeMode
            End Get
            Set(value As Boolean)
                _cumulativeMode = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Property OverlayNormalDistribution As Boolean
            Get
                Return _overlayNormalDistribution
            End Get
            Set(value As Boolean)
                _overlayNormalDistribution = value
                RaiseEvent settingsChanged()
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return _axis.Name
        End Function
    End Class
End Namespace
