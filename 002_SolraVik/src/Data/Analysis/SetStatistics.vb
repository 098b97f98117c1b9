Namespace Data.Analysis

    Public Class SetStatistics

        ''' <summary>
        ''' Mean, standard deviation, minimum and maximum of a stream of values, updated one value at a
        ''' time (Welford's method).
        ''' </summary>
        Public Class RunningStats
            Private _n As Long
            Private _mean As Double
            Private _m2 As Double
            Private _min As Double = Double.MaxValue
            Private _max As Double = Double.MinValue

            Public Sub Push(x As Double)
                _n += 1
                Dim delta As Double = x - _mean
                _mean += delta / _n
                _m2 += delta * (x - _mean)
                _min = Math.Min(_min, x)
                _max = Math.Max(_max, x)
            End Sub

            Public Function Mean() As Double
                Return _mean
            End Function

            ''' <summary>The sample standard deviation; 0 for fewer than two values.</summary>
            Public Function StandardDeviation() As Double
                Return If(_n > 1, Math.Sqrt(_m2 / (_n - 1)), 0.0)
            End Function

            Public ReadOnly Property Min As Double
                Get
                    Return _min
                End Get
            End Property

            Public ReadOnly Property Max As Double
                Get
                    Return _max
                End Get
            End Property
        End Class

    End Class

End Namespace
