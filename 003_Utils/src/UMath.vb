' Static numeric helpers: clamping to a range, a least-squares straight-line fit, and min, max,
' mean and population standard deviation over lists of doubles. The methods are independent,
' except that StdDev takes the mean Average produces; the private constructor prevents
' instantiation.
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Public Class UMath

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Bounds are inclusive, e.g. Limit(12, 0, 10) returns 10, Limit(-3, 0, 10) returns 0 and
    ''' Limit(5, 0, 10) returns 5.
    ''' </summary>
    Public Shared Function Limit(Of T As IComparable)(ByVal val As T, ByVal min As T, ByVal max As T) As T
        If (val.CompareTo(min) < 0) Then
            Return min
        ElseIf (val.CompareTo(max) > 0) Then
            Return max
        Else
            Return val
        End If
    End Function

    ''' <summary>
    ''' Code from: http://www.math.tamu.edu/appsci/NEW-fitting-math-basis.html
    ''' </summary>
    Public Shared Function LinearRegression(ByVal xValues() As Double, ByVal yValues() As Double) As Tuple(Of Double, Double)
        ' crossSum holds only the sum of x values; yValues must be at least as long as xValues.
        Dim crossSum As Double = 0.0#
        Dim ySum As Double = 0.0#

        'Calculate the sums of x and y values.
        For i As Integer = 0 To xValues.Length - 1
            crossSum += xValues(i)
            ySum += yValues(i)
        Next

        'Calculate shifted averages and other needed values.
        Dim xShiftedAverage As Double = crossSum / xValues.Length
        Dim yShiftedAverage As Double = ySum / xValues.Length

        Dim xDifferenceSumSquared As Double = 0.0#
        For i As Integer = 0 To xValues.Length - 1
            xDifferenceSumSquared += (xValues(i) - xShiftedAverage) * (xValues(i) - xShiftedAverage)
        Next

        Dim xyCrossSum As Double = 0.0#
        For i As Integer = 0 To xValues.Length - 1
            xyCrossSum += (xValues(i) - xShiftedAverage) * (yValues(i) - yShiftedAverage)
        Next

        'Calculate the coefficients.
        Dim estSlope As Double = xyCrossSum / xDifferenceSumSquared
        ' Slope is Sxy/Sxx, e.g. x {0,1,2}, y {1,3,5}: means 1 and 3, Sxx 2, Sxy 4, slope 2,
        ' intercept 3−2·1 = 1.
        Dim estYintercept As Double = yShiftedAverage - estSlope * xShiftedAverage

        ' Item1 is the intercept and Item2 the slope, so y ≈ Item1 + Item2·x.
        Return New Tuple(Of Double, Double)(estYintercept, estSlope)
    End Function

    ''' <summary>
    ''' Calculates the minimum of the argument list
    ''' </summary>
    Public Shared Function Min(ByVal values As List(Of Double)) As Double
        ' An empty list returns PositiveInfinity, and NaN entries are never picked since
        ' comparisons with NaN are false.
        Dim minValue As Double = Double.PositiveInfinity
        For Each val As Double In values
            If val < minValue Then
                minValue = val
            End If
        Next
        Return minValue
    End Function

    ''' <summary>
    ''' Calculates the maximum of the argument list
    ''' </summary>
    Public Shared Function Max(ByVal values As List(Of Double)) As Double
        Dim maxValue As Double = Double.NegativeInfinity
        For Each val As Double In values
            If val > maxValue Then
                maxValue = val
            End If
        Next
        Return maxValue
    End Function

    ''' <summary>
    ''' Calculates the average of the sequence
    ''' </summary>
    Public Shared Function Average(ByVal values As List(Of Double)) As Double
        Dim avg As Double = 0
        For Each val As Double In values
            avg += val
        Next
        ' An empty list gives 0/0, which is NaN.
        avg = avg / values.Count
        Return avg
    End Function

    ''' <summary>
    ''' Calculates the standard deviation of a sequence
    ''' </summary>
    Public Shared Function StdDev(ByVal avg As Double, ByVal values As List(Of Double)) As Double
        Dim stdev As Double = 0
        For Each val As Double In values
            stdev += (avg - val) * (avg - val)
        Next
        ' Divides by Count, not Count−1, so {2,4} with avg 3 gives sqrt(2/2) = 1.
        stdev = Math.Sqrt(stdev / values.Count)
        Return stdev
    End Function
End Class
