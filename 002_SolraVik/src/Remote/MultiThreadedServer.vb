Namespace Remote
    ''' <summary>
    ''' Coordinating server. It listens on one fixed port, and each RequestPort message starts a new
    ''' FileServer on a free port. The new port is sent back to the client as AllocatedPort.
    ''' Terminal messages from the child servers are relayed through this object's own event.
    ''' </summary>
    Public Class MultiThreadedServer
        Implements TerminalTextMessenger

        Private _syncDir As String ' path to manage dir
        Private _stdFilePath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\tmpSplitFile.dat"

        Private WithEvents bgw As New System.ComponentModel.BackgroundWorker
        Private _message As String

        Private tcp As TCPSlave
        Private servers As New List(Of FileServer)

        ''' <summary>
        ''' The worker starts at once, so the accept/receive loop runs in the background as soon as
        ''' the object exists.
        ''' </summary>
        Sub New(ByVal port As Int16, syncDir As String)
            _syncDir = syncDir
            tcp = New TCPSlave(port)
            bgw.WorkerSupportsCancellation = True
            bgw.WorkerReportsProgress = True
            bgw.RunWorkerAsync()
        End Sub

        ''' <summary>
        ''' Each child server is asked to stop before this worker is cancelled. The cancellation is
        ''' only noticed when Run reaches one of its CancellationPending checks around Receive.
        ''' </summary>
        Sub Close()
            For i = 0 To servers.Count - 1
                servers(i).Close()
            Next

            bgw.CancelAsync()
            tcp.close()
        End Sub

        Public Function isBusy() As Boolean
            Return bgw.IsBusy
        End Function

        Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
            System.Threading.Thread.Sleep(1000) ' so that the event receiver has a change to receive a message
            RaiseEvent newTerminalTextMessage("MultiThreaded server ready.", True, Color.LimeGreen)
            tcp.connect()
            Run(sender, e)
            RaiseEvent newTerminalTextMessage("MultiThreaded server closed.", True, Color.LimeGreen)
        End Sub

        Public ReadOnly Property Status()
            Get
                Return _message
            End Get
        End Property

        Private Sub Run(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
            While True
                ' Cancellation is checked both before and after the blocking Receive. A cancel
                ' requested while Receive waits therefore takes effect as soon as it returns.
                If sender.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                Dim r As RFile.SerializedObjectForTCP = tcp.Receive()
                If sender.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                ' Nothing results are ignored. Any message type other than RequestPort is read and
                ' dropped.
                If Not Object.Equals(Nothing, r) Then
                    If r.Type = RFile.SType.RequestPort Then
                        Dim pr As SolraVik.Remote.RFile.RequestPort = DirectCast(r, SolraVik.Remote.RFile.RequestPort)
                        ' Idle servers are pruned before a port is chosen, so ports of servers
                        ' that have stopped can be handed out again.
                        checkupdateservers()
                        Dim newport As Integer = getFirstFreePort()
                        Dim server As New FileServer(newport, _syncDir)
                        servers.Add(server)
                        ' The handler is removed again in checkupdateservers when the server is
                        ' dropped from the list.
                        AddHandler server.newTerminalTextMessage, AddressOf messagerelay
                        RaiseEvent newTerminalTextMessage("Started new server at port:" & newport, True, Color.LimeGreen)
                        tcp.send(New RFile.AllocatedPort(newport))
                    End If
                End If

            End While
        End Sub

        Private Sub messagerelay(ByVal s As String, newline As Boolean, c As Color)
            RaiseEvent newTerminalTextMessage(s, newline, c)
        End Sub

        Private Sub checkupdateservers()
            Dim servers2keep As New List(Of FileServer)
            For s = 0 To servers.Count - 1
                ' A server is closed when it is initialised and DateDiff reports more than one
                ' minute since its last activity, or when it is no longer connected. And evaluates
                ' both operands, not short-circuiting.
                If (DateDiff(DateInterval.Minute, servers(s).LastActivity, Now()) > 1 And servers(s).Initialised) Or Not servers(s).Connected Then
                    servers(s).Close()
                End If
                ' Whether a server is kept depends only on its worker still running. A server
                ' closed just above whose worker has not yet finished stays in the list until a
                ' later pass.
                If servers(s).isBusy Then
                    servers2keep.Add(servers(s))
                Else
                    RaiseEvent newTerminalTextMessage("Stopped server at port:" & servers(s).Port, True, Color.LimeGreen)
                    RemoveHandler servers(s).newTerminalTextMessage, AddressOf messagerelay
                End If
            Next
            servers = servers2keep

        End Sub

        ''' <summary>
        ''' The search walks upward from 6001 and returns the lowest port no listed server uses.
        ''' With servers on 6001 and 6003 it returns 6002. With 6001 and 6002 it returns 6003.
        ''' </summary>
        Private Function getFirstFreePort() As Integer
            Dim port As Integer = 6001
            While servers.Exists(Function(srv) srv.Port = port)
                port += 1
            End While
            Return port
        End Function

        Private Sub CheckUnfinishedSplittedFiles(name As String)

        End Sub


        Public Event ClearTerminal() Implements TerminalTextMessenger.ClearTerminal
        Public Event newTerminalTextMessage(ByVal s As String, ByVal newline As Boolean, ByVal c As Color) Implements TerminalTextMessenger.newTerminalTextMessage


    End Class
End Namespace
