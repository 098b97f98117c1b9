Namespace Calibration.SamplePump

    ''' <summary>
    ''' The calibrated speed ratio of a sample pump and the date it was calibrated on.
    ''' </summary>
    <Serializable>
    Public Class SamplePumpCalibrationData
        Public ReadOnly SpeedRatio As Double
        Public ReadOnly CalbrationDate As Date

        Public Sub New(speedRatio As Double)
            Me.SpeedRatio = speedRatio
            CalbrationDate = Date.Now
        End Sub
    End Class

End Namespace
