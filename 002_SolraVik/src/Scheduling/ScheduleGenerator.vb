Namespace Scheduling

    ''' <summary>
    ''' The times of a schedule: every minute of the minute list, in every hour of the hour list, on
    ''' every day of the week of the day list (0 = Sunday), from start to finish.
    ''' </summary>
    Public Class ScheduleGenerator

        Private _start As Date
        Private _finish As Date
        Private _days As IEnumerable(Of Integer)
        Private _hours As IEnumerable(Of Integer)
        Private _minutes As IEnumerable(Of Integer)

        Public Sub New(start As Date, finish As Date, days As IEnumerable(Of Integer), hours As IEnumerable(Of Integer), minutes As IEnumerable(Of Integer))
            _start = start
            _finish = finish
            _days = days
            _hours = hours
            _minutes = minutes
        End Sub

        ''' <summary>
        ''' True when a time of the schedule lies within tolerance of t.
        ''' </summary>
        Public Function IsInSchedule(t As Date, tolerance As TimeSpan) As Boolean
            Dim first As Date = t - tolerance
            Dim s As New Date(first.Year, first.Month, first.Day, first.Hour, first.Minute, 0)
            If s < first Then s = s.AddMinutes(1)
            While s <= t + tolerance
                If s >= _start AndAlso s <= _finish AndAlso _days.Contains(CInt(s.DayOfWeek)) AndAlso
                    _hours.Contains(s.Hour) AndAlso _minutes.Contains(s.Minute) Then
                    Return True
                End If
                s = s.AddMinutes(1)
            End While
            Return False
        End Function
    End Class

End Namespace
