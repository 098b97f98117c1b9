Partial Public Class ctrlHistogram

    Partial Public Class HistogramData

        ''' <summary>
        ''' The normal distribution of the histogram's mean and standard deviation, scaled to its number
        ''' of particles: the expected count of each bin at the bin's middle, or their running total when
        ''' cumulative (the bins then hold running totals as well).
        ''' </summary>
        Public Function Distribution(cumulative As Boolean) As ZedGraph.PointPairList
            Dim n As Double = If(cumulative, Bins(Bins.Length - 1), Bins.Sum())
            _gauss = New ZedGraph.PointPairList()
            Dim total As Double = 0
            For i As Integer = 0 To Bins.Length - 1
                Dim x As Double = (Intervals(i) + Intervals(i + 1)) / 2
                Dim z As Double = (x - Mean) / StandardDeviation
                Dim expected As Double = n * (Intervals(i + 1) - Intervals(i)) * Math.Exp(-z * z / 2) / (StandardDeviation * Math.Sqrt(2 * Math.PI))
                total += expected
                _gauss.Add(x, If(cumulative, total, expected))
            Next
            Return _gauss
        End Function

    End Class

End Class
