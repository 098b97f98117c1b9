Namespace Scheduling

    ''' <summary>
    ''' Something the instrument does on its own at a time of the schedule.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class task

        Protected _cytosettings As SolraVik.CytoSettings.SolraVikSetting

        ''' <summary>
        ''' When the task starts (for an interval task: when its interval begins).
        ''' </summary>
        Public Property Start As Date

        Public Overridable Property Done As Boolean

        Public Overridable ReadOnly Property IsShutdownTask As Boolean
            Get
                Return False
            End Get
        End Property

        Public Sub ReloadCytoSettings(c As SolraVik.CytoSettings.SolraVikSetting)
            _cytosettings = c
        End Sub

        Public Overridable Function IsExternalTriggerTask() As Boolean
            Return False
        End Function

        Public Overridable Function IsSpecificTimeMeasurement() As Boolean
            Return False
        End Function

        Public Overridable Function IsIntervalMeasurement() As Boolean
            Return False
        End Function
    End Class

End Namespace
