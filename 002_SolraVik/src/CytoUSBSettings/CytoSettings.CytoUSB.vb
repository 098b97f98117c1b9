' Defines two serializable data holders: RemoteSettings, a settable bag of remote sync and
' bandwidth options, and CytoUSBStatus, a read-only snapshot of a measurement's state whose values
' are all fixed when it is constructed.
Namespace CytoUSBSettings
<Serializable()>
Public Class RemoteSettings
    Property IifSyncLocation As String
    Property IifFileSync As iifFileSyncMode
    ''' <summary>
    ''' BandWidth starts at 1000 unless a caller assigns another value; the code gives no unit.
    ''' </summary>
    Property BandWidth As Integer = 1000
    Property CustomServerAddress As String
End Class

<Serializable()>
Public Class CytoUSBStatus
    Public Sub New(measurement As MeasurementSettings.Measurement, isBusy As Boolean, started As Date, scheduledTaskLength As Integer)
        _measurement = measurement
        _isBusy = isBusy
        _started = started
        ' LatestUpdate takes the local clock at construction, so it records when this snapshot was
        ' built, not when the measurement started.
        _latestUpdate = Now
        _scheduledTaskLength = scheduledTaskLength
    End Sub

    Public ReadOnly Property ScheduledTaskLength As Integer
        Get
            Return _scheduledTaskLength
        End Get
    End Property

    Public ReadOnly Property LatestUpdate As Date
        Get
            Return _latestUpdate
        End Get
    End Property

    Public ReadOnly Property MeasurementSettings As MeasurementSettings.Measurement
        Get
            Return Me._measurement
        End Get
    End Property

    Public ReadOnly Property IsBusy As Boolean
        Get
            Return Me._isBusy
        End Get
    End Property

    Public ReadOnly Property MeasurementStarted As Date
        Get
            Return Me._started
        End Get
    End Property

    ''' <summary>
    ''' These private fields are set only in the constructor, so a changed status needs a new
    ''' instance.
    ''' </summary>
    Dim _measurement As MeasurementSettings.Measurement
    Dim _latestUpdate As Date
    Dim _scheduledTaskLength As Integer
    Dim _started As Date
    Dim _isBusy As Boolean
End Class

End Namespace
