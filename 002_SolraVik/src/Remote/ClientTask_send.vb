Namespace Remote
    ''' <summary>
    ''' Send task. It carries the name of the file to upload.
    ''' </summary>
    <Serializable()> _
    Public Class ClientTask_send
        Inherits ClientTask

        ReadOnly Property [Filename]() As String
            Get
                Return _file
            End Get
        End Property
        Private _file As String

        Sub New(ByVal file As String, remoteSettings As RemoteSettings)
            MyBase.New(ClientTaskEnum.send, remoteSettings)
            _file = file
        End Sub

        Public Overrides Function ToString() As String
            ' The base class does not override ToString, so this appends the file name to the
            ' default type-name text.
            Return MyBase.ToString() & " " & _file
        End Function

        ''' <summary>
        ''' Equality looks only at Filename. Two send tasks for the same file count as equal even
        ''' when their RemoteSettings differ.
        ''' </summary>
        Overloads Shared Operator =(t1 As ClientTask_send, t2 As ClientTask_send)
            Return (t1.[Filename] = t2.[Filename])
        End Operator

        Overloads Shared Operator <>(t1 As ClientTask_send, t2 As ClientTask_send)
            Return (t1.[Filename] <> t2.[Filename])
        End Operator


    End Class
End Namespace
