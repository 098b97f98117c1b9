Namespace Scheduling

    ''' <summary>
    ''' A task that acquires measurements, at the days, hours and minutes of its lists between Start
    ''' and Finish.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class MeasurementTask
        Inherits task

        Public Property Enabled As Boolean = True
        Public Property Finish As Date
        Public Property ShutDown_Afterwards As Boolean
        Public Property Measurements As SolraVik.MeasurementSettings.Measurements

        ''' <summary>Days of the week, 0 = Sunday … 6 = Saturday.</summary>
        Protected _DayList As New List(Of Integer)
        Protected _HourList As New List(Of Integer)
        Protected _MinuteList As New List(Of Integer)

        Public ReadOnly Property DayList As List(Of Integer)
            Get
                Return _DayList
            End Get
        End Property

        Public ReadOnly Property HourList As List(Of Integer)
            Get
                Return _HourList
            End Get
        End Property

        Public ReadOnly Property MinuteList As List(Of Integer)
            Get
                Return _MinuteList
            End Get
        End Property

        Public Function getMeasurements() As SolraVik.MeasurementSettings.Measurements
            Return Measurements
        End Function

        Public MustOverride Function Check() As Boolean
        Public MustOverride Function TimeToStart() As TimeSpan
        Public MustOverride Function ShouldRun(t As Date, tolerance As TimeSpan, scheduler As ITaskScheduler) As Boolean
        Public MustOverride Sub Run(scheduler As ITaskScheduler)
    End Class

End Namespace
