Namespace MeasurementSettings

    Public Enum StartedBy
        Schedule
    End Enum

    ''' <summary>
    ''' The measurements one start acquires, in order, and the scheduled task that started them, if any.
    ''' </summary>
    <Serializable>
    Public Class Measurements
        Inherits List(Of Measurement)

        Public ScheduleTask As Scheduling.task
    End Class

End Namespace
