Imports System.Xml.Serialization

Namespace Concentration
    ''' <summary>
    ''' Represents the calculated Hardware driven concentration
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class HWConcentration

        Public count As Integer ' Number of events (sampleparticle trigger) counted from the start of a sample, but the value itself also has to be counted because 
        ' it will wrap around (and go back to 0) if it exceeds 16 bits, so a simple counter variable is also needed: counter_sec
        Public counter_sec As Integer
        Public TimeDifference As Double ' Sample time converted to seconds. Time differece from last sample to the actual sample, ie: elapsed time since start till now, in seconds.

        Public Sub New(count As Integer, counter_sec As Integer, timeDifference As Double)
            Me.count = count
            Me.TimeDifference = timeDifference
            Me.counter_sec = counter_sec
        End Sub

        ''' <summary>
        ''' Adds 2 HWConcentrations.
        ''' </summary>
        ''' <param name="h1"></param>
        ''' <param name="h2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Operator +(h1 As HWConcentration, h2 As HWConcentration) As HWConcentration
            Return New HWConcentration(h1.count + h2.count, h1.counter_sec + h2.counter_sec, h1.TimeDifference + h2.TimeDifference)
        End Operator

        ''' <summary>
        ''' Divides a HWConcentration by an amount.
        ''' </summary>
        ''' <param name="h1"></param>
        ''' <param name="d"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Operator /(h1 As HWConcentration, d As Double) As HWConcentration
            Return New HWConcentration(CInt(h1.count / d), CInt(h1.counter_sec / d), h1.TimeDifference / d)
        End Operator

        ''' <summary>
        ''' Interpolates the current scope of values and the scope of the given HW concentration to the calculated total value.
        ''' </summary>
        ''' <param name="hw">Concentration to interpolate with.</param>
        ''' <returns>A HWConcentration</returns>
        ''' <remarks></remarks>
        Public Function Interpolate(hw As HWConcentration) As HWConcentration
            If Me.count <= hw.count Then
                Return (hw + Me) / 2
            Else
                Dim r As HWConcentration = (New HWConcentration(hw.count + 65536, hw.counter_sec + 65536, hw.TimeDifference) + Me) / 2
                r.count = r.count Mod 65536
                r.counter_sec -= 32768
                Return r
            End If
        End Function

    End Class
End Namespace
