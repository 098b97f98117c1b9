Imports Xunit
Imports SolraVik.Scheduling
Imports SolraVik.MeasurementSettings

Public Class SchedulingTests

    ''' <summary>Records what the schedule asks the instrument to do.</summary>
    Private Class RecordingScheduler
        Implements ITaskScheduler

        Public LocationOK As Boolean = True
        Public ReadOnly Acquired As New List(Of Tuple(Of Measurements, Boolean, StartedBy))

        Public Function getLocationIsOK(t As task) As Boolean Implements ITaskScheduler.getLocationIsOK
            Return LocationOK
        End Function

        Public Sub Acquire(m As Measurements, shutdownAfterwards As Boolean, startedBy As StartedBy) Implements ITaskScheduler.Acquire
            Acquired.Add(Tuple.Create(m, shutdownAfterwards, startedBy))
        End Sub
    End Class

    Private Shared Function MakeTask(start As Date, finish As Date, days As Integer(), hours As Integer(), minutes As Integer()) As IntervalTask
        Dim t As New IntervalTask() With {.Start = start, .Finish = finish, .Measurements = New Measurements()}
        t.DayList.AddRange(days)
        t.HourList.AddRange(hours)
        t.MinuteList.AddRange(minutes)
        Return t
    End Function

    Private Shared ReadOnly AllDays As Integer() = Enumerable.Range(0, 7).ToArray()
    Private Shared ReadOnly AllHours As Integer() = Enumerable.Range(0, 24).ToArray()

    <Fact>
    Public Sub IntervalTaskRunsOnlyAtItsScheduledTimes()
        ' Monday 1 January 2024 to the Monday after; Mondays (1) and Wednesdays (3) at 8:00 and 8:30.
        Dim start As New Date(2024, 1, 1)
        Dim t = MakeTask(start, start.AddDays(7), {1, 3}, {8}, {0, 30})
        Dim scheduler As New RecordingScheduler()

        Dim runs As New List(Of Date)
        For m = 0 To 7 * 24 * 60 - 1
            Dim time = start.AddMinutes(m)
            If t.ShouldRun(time, TimeSpan.Zero, scheduler) Then runs.Add(time)
        Next
        Assert.Equal({New Date(2024, 1, 1, 8, 0, 0), New Date(2024, 1, 1, 8, 30, 0),
                      New Date(2024, 1, 3, 8, 0, 0), New Date(2024, 1, 3, 8, 30, 0)}, runs)

        scheduler.LocationOK = False
        Assert.False(t.ShouldRun(New Date(2024, 1, 1, 8, 0, 0), TimeSpan.Zero, scheduler))
        ' Outside Start..Finish nothing runs, although the weekday and time match.
        scheduler.LocationOK = True
        Assert.False(t.ShouldRun(New Date(2024, 1, 8, 8, 0, 0), TimeSpan.Zero, scheduler))
    End Sub

    <Fact>
    Public Sub TimeToStartFindsTheNextScheduledMinute()
        Dim target = Now.AddMinutes(20)
        Dim t = MakeTask(Now.AddHours(-1), Now.AddDays(8), AllDays, AllHours, {target.Minute})
        Dim wait = t.TimeToStart()
        ' Within a minute before the scheduled minute (the task accepts a minute of tolerance).
        Assert.InRange(wait.TotalMinutes, 18, 20)
    End Sub

    <Fact>
    Public Sub RunAcquiresAndBlocksAnotherStartForNineMinutes()
        Dim t = MakeTask(Now.AddHours(-1), Now.AddDays(1), AllDays, AllHours, Enumerable.Range(0, 60).ToArray())
        t.ShutDown_Afterwards = True
        Dim scheduler As New RecordingScheduler()
        Dim minute = Now.Date.AddHours(Now.Hour).AddMinutes(Now.Minute)

        Assert.True(t.ShouldRun(minute, TimeSpan.Zero, scheduler))
        t.Run(scheduler)

        Dim acquired = Assert.Single(scheduler.Acquired)
        Assert.Same(t.Measurements, acquired.Item1)
        Assert.Same(t, acquired.Item1.ScheduleTask)
        Assert.True(acquired.Item2)
        Assert.Equal(StartedBy.Schedule, acquired.Item3)

        Assert.False(t.ShouldRun(minute.AddMinutes(5), TimeSpan.Zero, scheduler))
        Assert.True(t.ShouldRun(minute.AddMinutes(10), TimeSpan.Zero, scheduler))
    End Sub

    <Fact>
    Public Sub ScheduleBlocksShutdownBeforeTheNextRun()
        Dim nextRun = Now.AddMinutes(5)
        Dim s As New Schedule(Nothing)
        s.addTask(MakeTask(Now.AddHours(-1), Now.AddDays(1), AllDays, AllHours, {nextRun.Minute}))
        Assert.Equal(1, s.Length)
        Assert.False(s.instrumentCanShutdown(600))
        Assert.True(s.instrumentCanShutdown(60))
    End Sub

    <Fact>
    Public Sub ARunOnAnotherWeekdayDoesNotBlockShutdown()
        ' Only the day after tomorrow, at the minute that comes five minutes from now.
        Dim t = MakeTask(Now.AddHours(-1), Now.AddDays(8), {CInt(Now.AddDays(2).DayOfWeek)}, AllHours, {Now.AddMinutes(5).Minute})
        Assert.True(t.InstrumentCanShutDown(600))
    End Sub

    <Fact>
    Public Sub AnUnforcedClearRemovesAFatalRestartFlagThisProcessDidNotSet()
        Dim oldDir = SolraVik.Dirs.stdScheduleDirPath
        SolraVik.Dirs.stdScheduleDirPath = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(SolraVik.Dirs.stdScheduleDirPath)
        Try
            ' The flag file is left by the process that restarted this one.
            IO.File.WriteAllText(IO.Path.Combine(SolraVik.Dirs.stdScheduleDirPath, SolraVik.ReStartFlags.FATAL_RESTART_LABEL & ".txt"), "")
            Assert.True(SolraVik.ReStartFlags.IsFatalRestart())
            SolraVik.ReStartFlags.ClearFatalRestartFlag(False)
            Assert.False(SolraVik.ReStartFlags.IsFatalRestart())
        Finally
            IO.Directory.Delete(SolraVik.Dirs.stdScheduleDirPath, True)
            SolraVik.Dirs.stdScheduleDirPath = oldDir
        End Try
    End Sub
End Class
