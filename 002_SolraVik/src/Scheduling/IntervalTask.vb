Namespace Scheduling

    ''' <summary>
    ''' A task which must be run according to a schedule.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Class IntervalTask
        Inherits MeasurementTask

        Sub New()

        End Sub

        Overrides Function IsIntervalMeasurement() As Boolean
            Return True
        End Function

        Public Overrides Function Check() As Boolean
            Return True
        End Function

        Public Overrides Property Done As Boolean
            Get
                Return False 'Because interval tasks can be started at indefinitely many times, they can never be completed. This causes the measurement overview to keep refreshing even if a scheduled interval 
            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        'String manager for driven task, to see when it is between first measurement and last measurement
        Private _done_at As New Collection

        Public Sub Started(ByVal d As Date)
            _done_at.Add(d)
        End Sub

        ''' <summary>
        ''' Check if a measurement can be started in the interval. 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Up to 1 week ahead</remarks>
        Overrides Function TimeToStart() As TimeSpan
            Dim duration As New TimeSpan(0, 1, 0)
            Dim current As Date = Now

            ' Scans one minute at a time from now over one week plus 10 minutes, which is 10091
            ' candidates. It returns the minutes until the first candidate RequestStart accepts
            ' with a one-minute tolerance, skipping the five-minute recent-start rule.
            For t_ As Integer = 0 To (7 * 24 * 60) + 10
                Dim time As Date = current.AddMinutes(t_)
                If t_ > 0 Then
                    time = time.Subtract(New TimeSpan(0, 0, current.Second)) 'Force a match in minutes even if the starting time is not an integer-multiple of a minute.
                End If

                If RequestStart(time, duration, True) Then
                    Return New TimeSpan(0, t_, 0) 'Return the timespan until the start of the measurement.
                End If
            Next

            'No start found in this interval. Check again after this time has passed. (Do not shutdown)
            Return New TimeSpan(-1)
        End Function

        'Check whether current time is in the interval. If so then it's active.
        Private Function IsActive() As Boolean
            ' The comparisons are strict, so exactly at Start or Finish the task is not active.
            Return Enabled AndAlso Now > Start AndAlso Now < Finish
        End Function

        ''' <summary>
        ''' Returns False only when a scheduled time lies ahead by less than shutdownDelay. The
        ''' value compared is in seconds, because it comes from DateDiff with DateInterval.Second.
        ''' </summary>
        Public Function InstrumentCanShutDown(shutdownDelay As Integer) As Boolean
            If Not IsActive() Then 'If not active, it's OK to shutdown
                Return True
            End If

            Dim timesinceStartInMin As Long = DateDiff(DateInterval.Minute, LastStarted, Now)


            Dim soonestNextRun_min As Integer = Integer.MaxValue
            For Each day In _DayList


                'How many days until the next one?
                Dim daysInAdvance As Integer
                Dim dayOfWeek As DayOfWeek() = {System.DayOfWeek.Sunday, System.DayOfWeek.Monday, System.DayOfWeek.Tuesday, System.DayOfWeek.Wednesday, System.DayOfWeek.Thursday, System.DayOfWeek.Friday, System.DayOfWeek.Saturday}
                For daysInAdvance = 0 To 6
                    ' Day values index this array, where 0 is Sunday and 6 is Saturday. A value
                    ' outside 0 to 6 throws IndexOutOfRangeException.
                    If (Now.AddDays(daysInAdvance).DayOfWeek = dayOfWeek(day)) Then
                        Exit For
                    End If
                Next
                Dim day_ As Date = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0).AddDays(daysInAdvance)

                'If a run hasn't been started and should have been started today
                If Math.Abs(DateDiff(DateInterval.Day, Now, day_)) < 2 Then

                    For Each hour As Integer In _HourList
                        Dim hour_ As Date = New Date(day_.Year, day_.Month, day_.Day, hour, 0, 0)

                        ' Only hours within 61 minutes of now are examined, so only runs in
                        ' roughly the next hour can block a shutdown.
                        If Math.Abs(DateDiff(DateInterval.Minute, Now, hour_)) < 61 Then
                            For Each minute As Integer In _MinuteList

                                Dim min_ As Date = New Date(day_.Year, day_.Month, day_.Day, hour, minute, 0)

                                'Save which time in advance the next scheduled run is.
                                If soonestNextRun_min > DateDiff(DateInterval.Second, Now, min_) And DateDiff(DateInterval.Second, Now, min_) > 0 Then
                                    soonestNextRun_min = CInt(DateDiff(DateInterval.Second, Now, min_))
                                End If

                            Next
                        End If
                    Next
                End If
            Next

            If soonestNextRun_min < shutdownDelay Then
                Return False
            Else
                Return True
            End If

        End Function

        Public Function RequestStart(ByVal t As DateTime, tolerance As TimeSpan, ignorelaststart As Boolean) As Boolean
            ' Unlike IsActive, a time exactly at Start or Finish passes this bound.
            If Start > t Or Finish < t Then
                Return False 'Outside of interval, no
            End If

            ' A start less than nine minutes after the last recorded one is always refused, even
            ' when ignorelaststart is True. With no recorded start, LastStarted is the minimum
            ' date, so this check passes.
            If t - LastStarted() < New TimeSpan(0, 9, 0) Then
                Return False
            End If

            Dim notrecentlystarted As Boolean = DateDiff(DateInterval.Minute, LastStarted, t) > 5

            If ignorelaststart Then
                notrecentlystarted = True
            End If

            Dim schedulegen As New ScheduleGenerator(Start, Finish, _DayList, _HourList, _MinuteList) 'OK to start when it is in the scheduler
            Return schedulegen.IsInSchedule(t, tolerance) And notrecentlystarted
        End Function

        Function LastStarted() As Date
            If Object.Equals(Nothing, _done_at) Then
                Return New Date(0)
            End If

            ' With no recorded start, the minimum date is returned, so every elapsed-time check
            ' against it passes.
            If _done_at.Count = 0 Then
                Return New Date(0)
            Else
                ' The VB Collection is 1-based, so index Count is the most recently added start.
                Return CDate(_done_at(_done_at.Count))
            End If
        End Function

        Public Overrides Function IsExternalTriggerTask() As Boolean
            Return False
        End Function

        Public Overrides Function IsSpecificTimeMeasurement() As Boolean
            Return False
        End Function

        Public Overrides Function [ShouldRun](t As System.DateTime, tolerance As TimeSpan, ByVal scheduler As ITaskScheduler) As Boolean
            ' AndAlso skips the location query when the schedule already refuses.
            Return RequestStart(t, tolerance, False) AndAlso scheduler.getLocationIsOK(Me)

        End Function


        Public Overrides Sub Run(scheduler As Solravik.Scheduling.ITaskScheduler)
            ' The start is recorded before acquiring, so the nine-minute rule in RequestStart
            ' blocks a second start while this one runs.
            Started(Now)

            Dim m As SolraVik.MeasurementSettings.Measurements = getMeasurements()
            m.ScheduleTask = Me 'Make sure that not the entire object is copied. It can only be passed on by reference.
            scheduler.Acquire(m, Me.ShutDown_Afterwards, MeasurementSettings.StartedBy.Schedule)

        End Sub

    End Class

End Namespace
