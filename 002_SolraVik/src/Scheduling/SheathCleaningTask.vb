Namespace Scheduling

    ''' <summary>
    ''' Cleans the sheath at Start; the schedule keeps it apart from measurement tasks.
    ''' </summary>
    <Serializable()>
    Public Class SheathCleaningTask
        Inherits task

        Public Overrides Function IsIntervalMeasurement() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' False while the cleaning is still to come within shutdownDelay seconds.
        ''' </summary>
        Public Function InstrumentCanShutDown(shutdownDelay As Integer) As Boolean
            Return Done OrElse Start <= Now OrElse DateDiff(DateInterval.Second, Now, Start) >= shutdownDelay
        End Function
    End Class

End Namespace
