Namespace Remote
    ''' <summary>
    ''' Receive task. It holds the name of the file to fetch and an optional local output path.
    ''' </summary>
    <Serializable()> _
    Public Class ClientTask_receive
        Inherits ClientTask

        Private _file As String
        Private _outfile As String

        Sub New(ByVal file As String, remoteSettings As RemoteSettings)
            MyBase.New(ClientTaskEnum.receive, remoteSettings)
            _file = file
        End Sub

        Sub New(ByVal file As String, outfile As String, remoteSettings As RemoteSettings)
            MyBase.New(ClientTaskEnum.receive, remoteSettings)
            _file = file
            _outfile = outfile
        End Sub

        ReadOnly Property [Filename]() As String
            Get
                Return _file
            End Get
        End Property

        ReadOnly Property OutFilename() As String
            Get
                ' When the short constructor was used, _outfile is Nothing, which VB compares
                ' equal to "". The default location is then joined directly to the file name with
                ' no separator added, so "C:\dl\" and "a.txt" give "C:\dl\a.txt".
                If _outfile = "" Then
                    Return Me.RemoteSettings.DefaultDownloadLocation & _file
                Else
                    Return _outfile
                End If
            End Get
        End Property
    End Class
End Namespace
