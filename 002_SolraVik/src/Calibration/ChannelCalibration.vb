Namespace Calibration
    ''' <summary>
    ''' Represents channel calibration
    ''' </summary> 
    <Serializable()>
    Public Class ChannelCalibration

        Private _amplitudeFactor As Double
        Private _lengthFactor As Double

        Public Sub New(amplitudeFactor As Double, lengthFactor As Double)
            _amplitudeFactor = amplitudeFactor
            _lengthFactor = lengthFactor
        End Sub

        Public ReadOnly Property amplitudeFactor As Double
            Get
                Return _amplitudeFactor
            End Get
        End Property

        Public ReadOnly Property lengthFactor As Double
            Get
                Return _lengthFactor
            End Get
        End Property

    End Class
End Namespace
