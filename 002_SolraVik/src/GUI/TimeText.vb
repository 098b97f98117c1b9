Namespace GUI
''' <summary>
''' TimeText class, in which you type time in two slots: minutes and seconds
''' </summary>
''' <remarks>To keep solid control, seconds value will always be lower than 60</remarks>
Public Class TimeText
    ''' <summary>
    ''' Control get and set property of total time shown in the control
    ''' </summary>
    ''' <value>Seconds written in the control</value>
    Public Property TotalSeconds() As Integer
        Get
            ' Minutes and seconds combine, e.g. 2 min 30 s gives 150.
            Return CInt(NumericUpDownMinutes.Value * 60 + NumericUpDownSeconds.Value)
        End Get
        Set(ByVal value As Integer)
            If (value < _minimum) Then
                value = _minimum
            End If
            If (value > _maximum) Then
                value = _maximum
            End If

            ' The clamped value splits back, e.g. 150 gives 2 min 30 s; values must stay within
            ' 5999, the 99 min 59 s the spinners allow.
            NumericUpDownMinutes.Value = CDec(Math.Floor(value / 60))
            NumericUpDownSeconds.Value = CDec(value - Math.Floor(value / 60) * 60)
        End Set
    End Property

    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub Numeric_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownSeconds.ValueChanged, NumericUpDownMinutes.ValueChanged
        ' Setting TotalSeconds here re-enters this handler, so ValueChanged can fire several times
        ' for one edit.
        If TotalSeconds < _minimum Then
            TotalSeconds = _minimum
        End If
        If TotalSeconds > _maximum Then
            TotalSeconds = _maximum
        End If

        RaiseEvent ValueChanged(sender, e)
    End Sub

    Private _minimum As Integer = 0
    ''' <summary>
    ''' Changing the limits does not re-clamp the shown value.
    ''' </summary>
    Public Property Minimum() As Integer
        Get
            Return _minimum
        End Get
        Set(ByVal value As Integer)
            _minimum = value
        End Set
    End Property

    Private _maximum As Integer = Integer.MaxValue
    Public Property Maximum() As Integer
        Get
            Return _maximum
        End Get
        Set(ByVal value As Integer)
            _maximum = value
        End Set
    End Property



End Class
End Namespace
