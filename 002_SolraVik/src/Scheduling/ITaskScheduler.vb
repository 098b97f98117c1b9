Namespace Scheduling

    ''' <summary>
    ''' What runs the schedule: it knows the instrument's location and starts acquisitions.
    ''' </summary>
    Public Interface ITaskScheduler
        Function getLocationIsOK(t As task) As Boolean
        Sub Acquire(m As SolraVik.MeasurementSettings.Measurements, shutdownAfterwards As Boolean, startedBy As SolraVik.MeasurementSettings.StartedBy)
    End Interface

End Namespace
