Namespace Remote
    ''' <summary>
    ''' Listing task. With the one-argument constructor Extension stays "*". The two-argument
    ''' constructor replaces it with the caller's pattern.
    ''' </summary>
    <Serializable()> _
    Public Class ClientTask_ls
        Inherits ClientTask
        ReadOnly Property Extension() As String
            Get
                Return _ext
            End Get
        End Property
        Private _ext As String = "*"

        Sub New(remoteSettings As RemoteSettings)
            MyBase.New(ClientTaskEnum.ls, remoteSettings)
        End Sub

        Sub New(remoteSettings As RemoteSettings, extension As String)
            MyBase.New(ClientTaskEnum.ls, remoteSettings)
            _ext = extension
        End Sub
    End Class
End Namespace
