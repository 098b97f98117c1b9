Namespace Remote
    ''' <summary>
    ''' Abstract base for the serializable task objects. Each subclass constructor passes its own
    ''' ClientTaskEnum value, so Task always matches the concrete type.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class ClientTask


        Private _serNr As String
        ReadOnly Property Task() As ClientTaskEnum
            Get
                Return _task
            End Get
        End Property
        Private _task As ClientTaskEnum

        ReadOnly Property RemoteSettings() As RemoteSettings
            Get
                Return _remoteSettings
            End Get
        End Property
        Private _remoteSettings As RemoteSettings

        <Serializable()> Delegate Sub ProgressUpdateEventHandler()
        ''' <summary>
        ''' NonSerialized keeps the subscribers of these events out of a serialized task, so only
        ''' the task data is written.
        ''' </summary>
        <NonSerialized()> Public Event StatusUpdate()
        <NonSerialized()> Public Event ProgressUpdate As ProgressUpdateEventHandler


        Public Property Status() As String
            Get
                Return _status
            End Get
            Set(value As String)
                _status = value
                ' StatusUpdate is raised on every assignment, even when the new text equals the
                ' old one.
                RaiseEvent StatusUpdate()
            End Set
        End Property
        Private _status As String = "Pending"


        Public Property Progress() As Double
            Get
                Return _progress
            End Get
            Set(value As Double)
                ' The value is clamped to 0..100 before it is stored, so 150 becomes 100 and -5
                ' becomes 0. ProgressUpdate is then raised either way.
                If value > 100 Then value = 100
                If value < 0 Then value = 0
                _progress = value
                RaiseEvent ProgressUpdate()
            End Set
        End Property
        Private _progress As String

        Public Property NumberOfParts As Integer
            Get
                Return _numberOfParts
            End Get
            Set(value As Integer)
                _numberOfParts = value
                ' Changing the part count raises ProgressUpdate. Changing NumberOfFinishedParts
                ' below raises no event at all.
                RaiseEvent ProgressUpdate()
            End Set
        End Property
        Private _numberOfParts As Integer

        Public Property NumberOfFinishedParts As Integer
            Get
                Return _numberOfFinishedParts
            End Get
            Set(value As Integer)
                _numberOfFinishedParts = value
            End Set
        End Property
        Private _numberOfFinishedParts As Integer


        ''' <summary>
        ''' Friend limits direct construction to this assembly. Subclasses supply the task kind
        ''' here.
        ''' </summary>
        Friend Sub New(task As ClientTaskEnum, remoteSettings As RemoteSettings)
            _task = task
            _remoteSettings = remoteSettings
        End Sub

    End Class
End Namespace
