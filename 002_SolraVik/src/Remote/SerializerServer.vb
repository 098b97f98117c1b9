Imports System.ComponentModel

Namespace Remote
    ''' <summary>
    ''' Abstract single-connection server. A background worker waits for the TCPSlave connection,
    ''' then loops: it receives objects and hands each non-Nothing one to handlePackage. Subclasses
    ''' implement handlePackage and reply through Send.
    ''' </summary>
    Public MustInherit Class SerializerServer
        Implements TerminalTextMessenger

        Private WithEvents bgw As New System.ComponentModel.BackgroundWorker
        Private _message As String

        Private tcp As TCPSlave
        Public Event StatusUpdate()
        Private _port As Integer
        Private _lastActivity As DateTime

        Public ReadOnly Property LastActivity() As DateTime
            Get
                Return _lastActivity
            End Get
        End Property


        ''' <summary>
        ''' Set once, when the connection is made. Because it auto-resets, only one
        ''' waitForInitalisation call can see it. Later callers time out and should read Initialised
        ''' instead.
        ''' </summary>
        Private _InitialisedEvent As Threading.AutoResetEvent
        Private _initialised As Boolean = False

        ''' <summary>
        ''' The worker starts immediately. Callers can block on waitForInitalisation until a client
        ''' has connected.
        ''' </summary>
        Sub New(ByVal port As Int16)
            _port = port
            bgw.WorkerSupportsCancellation = True
            bgw.WorkerReportsProgress = True
            _InitialisedEvent = New Threading.AutoResetEvent(False)
            tcp = New TCPSlave(port)
            bgw.RunWorkerAsync()
        End Sub

        Public ReadOnly Property Connected() As Boolean
            Get
                Return tcp.Connected
            End Get
        End Property

        Public ReadOnly Property Port() As Integer
            Get
                Return _port
            End Get
        End Property

        Public ReadOnly Property Initialised() As Boolean
            Get
                Return _initialised
            End Get
        End Property

        Public Function waitForInitalisation(ByVal timeout_ms As Integer) As Boolean
            ' Returns False if no connection arrives within timeout_ms, or if another waiter
            ' already consumed the signal.
            Return _InitialisedEvent.WaitOne(timeout_ms)

        End Function

        Sub Close()
            ' Cancellation is only observed around Receive in Run, so the loop exits once Receive
            ' returns.
            bgw.CancelAsync()
            tcp.close()
        End Sub

        Public Function isBusy() As Boolean
            Return bgw.IsBusy
        End Function

        Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
            RaiseEvent newTerminalTextMessage(_port & ": Server started.", True, Color.LimeGreen)
            ' Any exception from connect, Receive or handlePackage ends the worker with a red
            ' message. isBusy then turns False, which lets MultiThreadedServer drop this server.
            Try
                tcp.connect()
                _initialised = True
                _InitialisedEvent.Set()
                Run(sender, e)
                RaiseEvent newTerminalTextMessage(_port & ": Server closed.", True, Color.LimeGreen)
            Catch ex As Exception
                RaiseEvent newTerminalTextMessage(_port & ": Error: " & ex.Message, True, Color.Red)
                Return
            End Try
        End Sub

        Private Sub BackgroundWorker_report(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles bgw.ProgressChanged
            ' The UserState passed with a progress report becomes the Status text, and
            ' StatusUpdate is raised.
            _message = CStr(e.UserState)
            RaiseEvent StatusUpdate()
        End Sub


        Public ReadOnly Property Status()
            Get
                Return _message
            End Get
        End Property

        Private Sub Run(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
            While True
                If sender.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                Dim r As RFile.SerializedObjectForTCP = tcp.Receive()
                If sender.CancellationPending Then
                    e.Cancel = True
                    Return
                End If
                ' Updated after every Receive return, including a Nothing result.
                ' MultiThreadedServer reads it to find idle servers.
                _lastActivity = Now
                If Not Object.Equals(Nothing, r) Then
                    handlePackage(r)
                End If
            End While
        End Sub
        ''' <summary>
        ''' Called on the worker thread for each received object, one at a time, in arrival order.
        ''' </summary>
        Public MustOverride Sub handlePackage(tmp As RFile.SerializedObjectForTCP)

        Protected Sub Send(ByVal o As Object)
            ' Replies go out on the same TCPSlave connection the request arrived on.
            tcp.send(o)
        End Sub


        Protected Sub raiseClearTerminal()
            RaiseEvent ClearTerminal()
        End Sub
        ''' <summary>
        ''' Protected Friend lets subclasses and other code in this assembly raise terminal messages
        ''' on this server's event.
        ''' </summary>
        Protected Friend Sub raiseNewTerminalTextMessage(ByVal s As String, ByVal newline As Boolean, ByVal c As Color)
            RaiseEvent newTerminalTextMessage(s, newline, c)
        End Sub

        Public Event ClearTerminal() Implements TerminalTextMessenger.ClearTerminal
        Public Event newTerminalTextMessage(ByVal s As String, ByVal newline As Boolean, ByVal c As Color) Implements TerminalTextMessenger.newTerminalTextMessage
    End Class
End Namespace
