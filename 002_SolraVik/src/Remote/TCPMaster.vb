Option Strict On
Imports System.Net.Sockets
Imports System.IO
Imports SolraVik.Remote.RFile
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports System.Diagnostics

Namespace Remote

    Public Class TCPMaster


        Private WithEvents tcpclient As TcpClient
        Private networkStream As NetworkStream

        Public Event ReportProgress(ByVal Progress As Double)


        Dim oldPosition As Int32 = 0
        Dim oldTimePoint As DateTime


        Private _settings As RemoteSettings
        Public Property Settings As RemoteSettings
            Get
                Return _settings
            End Get
            Set(value As RemoteSettings)
                _settings = value
            End Set
        End Property

        Private _port As Int32

        Public Property Port() As Int32
            Get
                Return _port
            End Get
            Set(value As Int32)
                _port = value
            End Set
        End Property


        ''' <summary>
        ''' Starts
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <param name="port"></param>
        ''' <remarks></remarks>
        Public Sub New(settings As RemoteSettings, port As Int32)
            _settings = settings
            _port = port

        End Sub

        ''' <summary>
        ''' Closes connectoin.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Close()
            If Not Object.Equals(Nothing, tcpclient) Then
                tcpclient.Close()
            End If
        End Sub


        ''' <summary>
        ''' Returns if a connection is present.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Connected() As Boolean
            Get
                If Object.Equals(Nothing, tcpclient) Then
                    Return False
                End If
                Return tcpclient.Connected
            End Get
        End Property

        ''' <summary>
        ''' Connects to the server.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub Connect()
            If Object.Equals(Nothing, tcpclient) Then
                'Starts a connection to the given address.
                tcpclient = New TcpClient(_settings.ServerAddress, _port)
                networkStream = tcpclient.GetStream()
            Else
                If Not tcpclient.Connected Then
                    tcpclient.Close()
                    tcpclient = New TcpClient(_settings.ServerAddress, _port)
                    networkStream = tcpclient.GetStream()
                End If
            End If
        End Sub

        Public Sub send(data As Object)

            'Connect
            Connect()

            'Serialize the object
            Dim bFormat As New BinaryFormatter

            If _settings.BandWidth > 0 Then
                'Transfer limit is set. Subdivide the total stream
                Dim mstream As New MemoryStream
                bFormat.Serialize(mstream, data)

                Dim sw As New Stopwatch

                sw.Start()

                'Transfer limit is given in kbytes/s. if it is 1 we need to stop reading after 1024 bytes 
                mstream.Position = 0
                While mstream.Position < mstream.Length
                    Dim bytes(_settings.BandWidth * 1024) As Byte

                    If bytes.Length > mstream.Length - mstream.Position Then
                        ReDim bytes(CInt(mstream.Length - mstream.Position - 1))
                    End If
                    mstream.Read(bytes, 0, bytes.Length)
                    sw.Start()
                    networkStream.Write(bytes, 0, bytes.Length)
                    networkStream.Flush()

                    If mstream.Position - mstream.Length = 0 Then
                        Exit While
                    Else


                        RaiseEvent ReportProgress(CDbl(mstream.Position) / CDbl(mstream.Length) * 100)

                        If sw.ElapsedMilliseconds < 1000 Then
                            Thread.Sleep(CInt(1000 - sw.ElapsedMilliseconds))
                        End If
                        sw.Reset()
                    End If

                End While

                RaiseEvent ReportProgress(CDbl(mstream.Position) / CDbl(mstream.Length) * 100)
            Else

                'We can send the whole thing in 1 go.
                bFormat.Serialize(networkStream, data)
            End If



        End Sub

        Public Function Receive() As RFile.SerializedObjectForTCP
            Dim bFormat As New BinaryFormatter
            Return CType(bFormat.Deserialize(networkStream), SerializedObjectForTCP)
        End Function


    End Class

End Namespace
