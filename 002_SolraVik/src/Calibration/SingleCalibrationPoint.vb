Imports System.Xml.Serialization

Namespace Calibration

    Public Structure SingleCalibrationPoint

        ''' <summary>
        ''' The speed of the filament
        ''' </summary>
        ''' <remarks></remarks>
        Public speed As Double

        ''' <summary>
        ''' The ratio calculated for the calibration point.
        ''' </summary>
        ''' <remarks></remarks>
        Public ratio As Double


        Public Sub New(speed As Double, ratio As Double)
            Me.speed = speed
            Me.ratio = ratio
        End Sub
    End Structure
End Namespace
