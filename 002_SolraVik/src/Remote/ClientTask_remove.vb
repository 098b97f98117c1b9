Namespace Remote
    ''' <summary>
    ''' Remove task. It carries only the name of the file to delete and is tagged with
    ''' ClientTaskEnum.remove.
    ''' </summary>
    <Serializable()> _
    Public Class ClientTask_remove
        Inherits ClientTask


        ReadOnly Property [Filename]() As String
            Get
                Return _file
            End Get
        End Property
        Private _file As String

        Sub New(ByVal file As String, remoteSettings As RemoteSettings)
            MyBase.New(ClientTaskEnum.remove, remoteSettings)
            _file = file
        End Sub
    End Class
End Namespace
