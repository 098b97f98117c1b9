Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolraVik.Remote.RFile
Imports System.Threading

Namespace Remote
    ''' <summary>
    ''' This class is used to host a TCP service acting as a server.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TCPSlave

        Dim tcpclient As TcpClient
        Dim networkStream As NetworkStream


        Dim tcpLis As TcpListener
        Dim _port As Int32

        Public Sub New(port As Short)
            _port = port
            ' Listens at once: the port is handed to the client before connect runs on a worker.
            tcpLis = New TcpListener(IPAddress.Any, _port)
            tcpLis.Start()
        End Sub


        ''' <summary>
        ''' Waits for and accepts a connection.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub connect()
            'Creates the connection
            Try
                tcpclient = tcpLis.AcceptTcpClient
                networkStream = tcpclient.GetStream
            Catch ex As SocketException

            End Try

        End Sub


        ''' <summary>
        ''' Returns if a connection is present.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Connected() As Boolean
            Get
                If tcpclient Is Nothing Then
                    Return False
                End If
                Return tcpclient.Connected
            End Get
        End Property

        ''' <summary>
        ''' Receives an object.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Receive() As RFile.SerializedObjectForTCP
            Try
                If networkStream.CanRead Then
                    Dim bFormat As New BinaryFormatter
                    Return CType(bFormat.Deserialize(networkStream), SerializedObjectForTCP)
                Else
                    Thread.Sleep(1000)
                    tcpLis = New TcpListener(IPAddress.Any, _port)
                    tcpLis.Start()

                    tcpclient = tcpLis.AcceptTcpClient
                    networkStream = tcpclient.GetStream
                    networkStream.ReadTimeout = 10000
                    networkStream.WriteTimeout = 10000
                End If
            Catch ex As Exception
                networkStream.Close()
                tcpclient.Close()
                tcpLis.Stop()
            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' Sends an object.
        ''' </summary>
        ''' <param name="o"></param>
        ''' <remarks></remarks>
        Public Sub send(ByVal o As Object)
            Try
                If networkStream.CanWrite Then
                    Dim bFormat As New BinaryFormatter
                    bFormat.Serialize(networkStream, o)
                End If
            Catch ex As Exception
                Thread.Sleep(1000)
            End Try

        End Sub

        ''' <summary>
        ''' Closes connectoin.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub close()
            tcpLis.Stop()
            If Not Object.Equals(Nothing, networkStream) Then
                networkStream.Close()
            End If
            If Not Object.Equals(Nothing, tcpclient) Then
                tcpclient.Close()
            End If

        End Sub


    End Class
End Namespace
