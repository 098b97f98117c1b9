' Queues remote file operations (upload, download, delete and listing) as ClientTask entries under
' rising integer IDs, and runs them one at a time on a background thread. Callers enqueue through
' addtask or the UploadFile, DownloadFile, DeleteFile and RequestFileList helpers, which save the
' queue to a temp file and wake the worker through an AutoResetEvent. The worker takes the lowest
' ID, makes sure a TCPMaster exists and a port is allocated, then dispatches on the task kind.
' Large uploads and all downloads move part by part. A task leaves the queue only when its work
' returns without an exception; otherwise it stays at the head and is retried after a 15-second
' wait.
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Net.Sockets
Imports System.IO
Imports System.ComponentModel
Imports SolraVik.Serializing
Imports SolraVik.Remote.RFile
Imports log4net

Namespace Remote
Public Class FileClient
        Implements TerminalTextMessenger

    Private Shared _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)
    Private WithEvents bgw As New BackgroundWorker
    Private _thread As Thread
    Private _autoresetEvent As New AutoResetEvent(False)

    ''' <summary>
    ''' Files longer than this many bytes are uploaded as a SplittedFile with parts of this size;
    ''' files of this size or smaller go as one RFile.File.
    ''' </summary>
    Private maxSize As Integer = 1056405 'in bytes.
    Private _globalSplittedFile As SplittedFile

    Private _taskListFile As String
    ''' <summary>
    ''' Keys come from _idgenerator, so ascending key order is queue order, and the worker always
    ''' picks the smallest key.
    ''' </summary>
    Private _taskList As ConcurrentDictionary(Of Integer, ClientTask) 'If task is removed, than no way to add back.

    Private WithEvents tcp As TCPMaster
    Private _isBusy As Boolean = True
    Private _state As String
    ''' <summary>
    ''' Next ID to hand out. It is incremented after every add, so IDs stay unique and increasing
    ''' within a run; init restarts it at 0 when renumbering saved tasks.
    ''' </summary>
    Private _idgenerator As Integer
    ''' <summary>
    ''' Maps each task object back to its queue ID so removeUploadFileTask can remove by task.
    ''' Dictionary.Add throws ArgumentException if the same task instance is added twice.
    ''' </summary>
    Private _lookupper As Dictionary(Of ClientTask, Integer)
    ''' <summary>
    ''' Count of consecutive failures shown in the retry status; reset after a finished upload and
    ''' after each part sent.
    ''' </summary>
    Private Failures As Integer = 0

    Public ReadOnly Property Remotesettings As RemoteSettings
        Get
            Return _remotesettings
        End Get
    End Property

    Private _remotesettings As RemoteSettings = New RemoteSettings

    Public Sub New()

    End Sub

    Public Event RefreshTasks()
    Public Event ProgressChanged()

    ''' <summary>
    ''' Must run before any task is added, because it creates the queue, the lookup and the worker
    ''' thread.
    ''' </summary>
    Public Sub init()
        _lookupper = New Dictionary(Of ClientTask, Integer)

        _taskListFile = _
            My.Computer.FileSystem.SpecialDirectories.Temp + "\CytoUSBSendList.dat"
        _taskList = New ConcurrentDictionary(Of Integer, ClientTask)

        If My.Computer.FileSystem.FileExists(_taskListFile) Then
            Try
                Dim list() As KeyValuePair(Of Integer, ClientTask) = loadFromFile(_taskListFile) 'Load last tasklist, could be incomplete.
                Array.Sort(list, Function(a, b) a.Key.CompareTo(b.Key)) 'The file keeps enumeration order; the saved IDs give the queue order.
                For i = 0 To list.Length - 1
                    ' Saved tasks are renumbered from 0 in sorted order, e.g. saved keys 3, 7, 9
                    ' become 0, 1, 2, keeping their relative order.
                    _taskList.TryAdd(_idgenerator, list(i).Value) 'Adds task list to tasklist that still needs to be processed.
                    _lookupper.Add(list(i).Value, _idgenerator)
                    _idgenerator += 1
                Next
            Catch ex As Exception
                _log.Error("Could not load tasklist file!", ex)
            End Try
        End If

        ' A background thread, so it does not keep the process alive once the foreground threads
        ' end.
        _thread = New Thread(AddressOf worker)
        _thread.IsBackground = True
        _thread.Start()
        _started = True
    End Sub

    Public ReadOnly Property isStarted As Boolean
        Get
            Return _started
        End Get
    End Property

    Private _started As Boolean

    Public ReadOnly Property IsBusy
        Get
            Return _isBusy
        End Get
    End Property

    Public ReadOnly Property Tasks As ConcurrentDictionary(Of Integer, ClientTask)
        Get
            Return _taskList
        End Get
    End Property

    ''' <summary>
    ''' Adds the whole batch, then saves and signals only once, so the worker is woken after every
    ''' item is queued.
    ''' </summary>
    Public Sub addtask(task As List(Of ClientTask))
        For i = 0 To task.Count - 1
            _taskList.TryAdd(_idgenerator, task(i)) 'Adds task list to tasklist that still needs to be processed.
            _lookupper.Add(task(i), _idgenerator)
            _idgenerator += 1
        Next
        saveTaskList()
        _autoresetEvent.Set()
        RaiseEvent RefreshTasks()
    End Sub

    ''' <summary>
    ''' Each change is followed by an ls task with a higher ID, so the remote listing is refreshed
    ''' after the change has run.
    ''' </summary>
    Public Sub UploadFile(file As String)
        addtask(New ClientTask_send(file, _remotesettings))
        addtask(New ClientTask_ls(_remotesettings))
    End Sub

    Public Sub DownloadFile(file As String)
        addtask(New ClientTask_receive(file, _remotesettings))
        addtask(New ClientTask_ls(_remotesettings))
    End Sub

    Public Sub DeleteFile(file As String)
        addtask(New ClientTask_remove(file, _remotesettings))
        addtask(New ClientTask_ls(_remotesettings))
    End Sub

    Public Sub RequestFileList()
        addtask(New ClientTask_ls(_remotesettings))
    End Sub

    Public Sub addtask(task As ClientTask)
        _taskList.TryAdd(_idgenerator, task)
        _lookupper.Add(task, _idgenerator)
        _idgenerator += 1
        saveTaskList()
        ' If the worker is busy, the AutoResetEvent stays signaled, and its next WaitOne returns
        ' at once.
        _autoresetEvent.Set()
        RaiseEvent RefreshTasks()
    End Sub

    Private Sub saveTaskList()
        Try
            ' Saves the key and task pairs, so init can restore the queue order from the saved
            ' IDs.
            SaveToFile(_taskListFile, _taskList.ToArray)
        Catch ex As Exception
            _log.Error("Could not Save tasklist file!", ex)
        End Try
    End Sub

    Public Event ls(f As FileList)

    Private WithEvents _currentTask As ClientTask

    ''' <summary>
    ''' This function will be used to send all files and request all serverfiles
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub worker()

        ' The loop never exits; the worker runs as long as the process does.
        While True
            ' With an empty queue it closes any open connection, then blocks until addtask
            ' signals.
            If _taskList.Count = 0 Then
                If Not Equals(Nothing, tcp) Then
                    tcp.Close()
                End If

                _autoresetEvent.WaitOne()
            End If

            ' Checked again because being woken does not mean a task is present, e.g. when
            ' removeAllUploadFileTasks has just cleared the queue.
            If _taskList.Count > 0 Then 'if there are tasks to do.
                ' The task is only read here, not removed, so a task that fails stays first and is
                ' tried again on the next pass.
                Dim kvp As KeyValuePair(Of Integer, ClientTask) = _taskList.OrderBy(Function(x) x.Key).First()
                Dim ID As Integer = kvp.Key
                _taskList.TryGetValue(ID, _currentTask)

                Try
                    ' The connection is created once from the first task's settings; later tasks
                    ' only replace its Settings.
                    If Equals(Nothing, tcp) Then
                        tcp = New TCPMaster(_currentTask.RemoteSettings, _currentTask.RemoteSettings.Port)
                    Else
                        tcp.Settings = _currentTask.RemoteSettings
                    End If

                    ' Runs before every task, but only negotiates when no port has been obtained
                    ' yet or the connection has dropped.
                    getPort()

                    Select Case _currentTask.Task
                        Case ClientTaskEnum.ls
                            Dim t As ClientTask_ls = _currentTask
                            _state = "Listing files..."
                            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
                            RaiseEvent ProgressChanged()
                            tcp.send(New RFile.RequestFileList(_currentTask.RemoteSettings.SerNr, t.Extension))
                            Dim remFList As SerializedObjectForTCP = tcp.Receive

                            _state = "Files listed"
                            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
                            RaiseEvent ProgressChanged()

                            ' The received object is passed to the ls event, which declares a
                            ' FileList, so it relies on a conversion from SerializedObjectForTCP.
                            RaiseEvent ls(remFList)
                        Case ClientTaskEnum.receive
                            Dim t As ClientTask_receive = _currentTask
                            receiveSplittedFile(tcp, t.Filename, t.RemoteSettings.SerNr, t.OutFilename)
                        Case ClientTaskEnum.remove
                            Dim t As ClientTask_remove = _currentTask
                            _state = "Sending removing request: " & Path.GetFileName(t.Filename)
                            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
                            RaiseEvent ProgressChanged()
                            Dim file As New RFile.DeleteFile(t.Filename, t.RemoteSettings.SerNr)

                            ' The delete request is sent without waiting for any reply.
                            tcp.send(file)
                        Case ClientTaskEnum.send
                            Dim t As ClientTask_send = _currentTask
                            _state = "Sending file: " & Path.GetFileName(t.Filename)
                            _currentTask.Status = "Uploading"
                            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
                            RaiseEvent ProgressChanged()

                            _currentTask.Progress = 0
                            ' A file one byte longer than maxSize is split; a file exactly maxSize
                            ' long is sent whole.
                            If My.Computer.FileSystem.GetFileInfo(t.Filename).Length > maxSize Then
                                sendSplittedFile(tcp, t.Filename, t.RemoteSettings.SerNr)
                            Else
                                tcp.send(New RFile.File(t.Filename, Nothing, t.RemoteSettings.SerNr))
                            End If
                            _currentTask.Status = "Finished"
                            Failures = 0
                            _state = "File send: " & Path.GetFileName(t.Filename)
                            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
                            RaiseEvent ProgressChanged()
                    End Select
                    ' Reached only when the task finished without an exception; the removal is
                    ' then saved and the UI refreshed.
                    _taskList.TryRemove(ID, _currentTask)
                    saveTaskList()
                    RaiseEvent RefreshTasks()
                Catch ex As SocketException
                    ' Forces a fresh port request on the next attempt, since the allocated port
                    ' may no longer be valid.
                    _requestedPortSuccess = False
                    _state = "Unable to connect"
                    RaiseEvent newTerminalTextMessage(_state, True, Color.Red)
                    RaiseEvent ProgressChanged()

                    RetryAfterFailure()
                Catch ex As IOException 'When trying to send file which is already open.
                    _state = ex.Message
                    RaiseEvent newTerminalTextMessage(_state, True, Color.Red)
                    RaiseEvent ProgressChanged()

                    RetryAfterFailure()
                Catch ex As Exception
                    _state = ex.Message
                    RaiseEvent newTerminalTextMessage(_state, True, Color.Red)
                    RaiseEvent ProgressChanged()

                    RetryAfterFailure()
                End Try
            End If
        End While
    End Sub

    Public Sub removeAllUploadFileTasks()
        Tasks.Clear()
        Try
            My.Computer.FileSystem.DeleteFile(_taskListFile)
        Catch ex As Exception

        End Try
        RaiseEvent RefreshTasks()
    End Sub

    Public Sub removeUploadFileTask(task As ClientTask_send)
        ' The task in progress cannot be removed; it beeps and returns instead.
        If task = _currentTask Then Beep() : Return
        ' Item throws KeyNotFoundException if the task was never added through addtask.
        Tasks.TryRemove(_lookupper.Item(task), task)
        saveTaskList()
        RaiseEvent RefreshTasks()
    End Sub

    Private _requestedPortSuccess As Boolean = False
    Private _allocatedPort As Integer

    ''' <summary>
    ''' Asks the server on the initial port for a port of its own, closes that connection and points
    ''' tcp at the allocated port for the task's traffic.
    ''' </summary>
    Private Sub getPort()
        If Not _requestedPortSuccess Or Not tcp.Connected Then
            _state = "Requesting port..."
            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
            RaiseEvent ProgressChanged()
            tcp.Port = 6662 'Reset port
            tcp.send(New RequestPort())

            Dim tob As SerializedObjectForTCP = tcp.Receive
            If tob.Type = SType.AllocatedPort Then
                Dim alloport As AllocatedPort = tob
                _allocatedPort = alloport.Port
                tcp.Close()
                tcp.Port = _allocatedPort
                _state = "Port received: " & _allocatedPort
                _requestedPortSuccess = True
                RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
                RaiseEvent ProgressChanged()
            Else
                ' Any other reply type throws, so the worker's generic handler reports it and
                ' retries the task.
                Throw New Exception("No port answer")
            End If
        End If
        portActive = Now
    End Sub

    Private portActive As DateTime

    ''' <summary>
    ''' Sends the SplittedFile header, then lets the server drive: each round asks which part it
    ''' wants and sends that part until the reply has Finished set. Part data is read just before
    ''' sending and released right after, so only one part is held in memory.
    ''' </summary>
    Private Sub sendSplittedFile(tcp As TCPMaster, file As String, instrument As String)
        Dim splitfile As New SplittedFile(file, Nothing, maxSize, instrument)
        tcp.send(splitfile)
        _currentTask.NumberOfParts = splitfile.NumberOfParts
        RaiseEvent newTerminalTextMessage("Number of fileparts: " & _currentTask.NumberOfParts, True, Color.LimeGreen)

        Dim requestfilepart As RequestFilePartID
        While True
            tcp.send(New RequestFilePartID(False, Path.GetFileName(splitfile.Filename)))
            requestfilepart = tcp.Receive

            _state = "Sending file: " & Path.GetFileName(file) & "; part: " &
                requestfilepart.PartID + 1 & " / " & splitfile.NumberOfParts
            RaiseEvent newTerminalTextMessage(".", False, Color.LimeGreen)
            If requestfilepart.Finished Then Exit While
            ' A part ID outside 0 to NumberOfParts-1 becomes an InvalidDataException, which the
            ' worker reports before retrying the whole task.
            If requestfilepart.PartID < 0 OrElse requestfilepart.PartID >= splitfile.NumberOfParts Then
                Throw New InvalidDataException("Requested file part out of range: " & requestfilepart.PartID)
            End If
            Dim part As SplittedFilePart = splitfile.Parts(requestfilepart.PartID)
            part.read()
            tcp.send(part)
            part.forget()

            Failures = 0
            ' Counts parts sent; tcp_ReportProgress uses it as the completed share.
            _currentTask.NumberOfFinishedParts += 1
        End While
        RaiseEvent newTerminalTextMessage(vbNewLine, False, Color.LimeGreen)
    End Sub

    ''' <summary>
    ''' Requests the file header; a NumberOfParts of 0 means the server has no such file. Parts are
    ''' requested one by one and written to outfile plus ".tmp", which is renamed to outfile only
    ''' after every part has been written.
    ''' </summary>
    Private Sub receiveSplittedFile(tcp As TCPMaster, file As String, instrument As String, outfile As String)
        _state = "Sending receive request: " & Path.GetFileName(file)
        RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
        RaiseEvent ProgressChanged()
        Dim requestsplitfile As New RequestSplittedFile(file, instrument)
        tcp.send(requestsplitfile)
        Dim splitfile As SplittedFile = tcp.Receive
        Dim partID As Integer = 0
        If splitfile.NumberOfParts > 0 Then
            While Not partID = -1
                Dim rpart As New RequestFilePart(partID, requestsplitfile.FileListName)
                _state = "Receiving file: " & Path.GetFileName(file) & "; part: " &
                    rpart.PartID + 1 & " / " & splitfile.NumberOfParts
                tcp.send(rpart)

                Dim part As SplittedFilePart = tcp.Receive
                splitfile.Parts(partID) = part
                Dim tmpfilename As String = outfile & ".tmp"
                part.WriteAndForget(tmpfilename)

                partID = -1
                ' Picks the lowest part not yet written, or leaves -1 to end the loop. With 3
                ' parts, after parts 0 and 1 are written partID becomes 2; after part 2 it stays
                ' -1.
                For i = 0 To splitfile.NumberOfParts - 1
                    If Not splitfile.Parts(i).WrittenToFile Then
                        partID = i
                        Exit For
                    End If
                Next
            End While

            ' RenameFile throws when the target name exists, so an older copy is deleted first;
            ' the new name has no folder, so the file stays in the folder of the .tmp file.
            If My.Computer.FileSystem.FileExists(outfile) Then
                My.Computer.FileSystem.DeleteFile(outfile)
            End If
            My.Computer.FileSystem.RenameFile(outfile & ".tmp", Path.GetFileName(outfile))

            _state = "File received: " & file
            RaiseEvent newTerminalTextMessage(_state, True, Color.LimeGreen)
            RaiseEvent ProgressChanged()
        Else
            _state = "File not found: " & file
            RaiseEvent newTerminalTextMessage(_state, True, Color.Orange)
            RaiseEvent ProgressChanged()
        End If
    End Sub

    ''' <summary>
    ''' Blocks the worker for 15 seconds, updating the status each second from 14 down to 0; the
    ''' worker loop then retries the same task.
    ''' </summary>
    Private Sub RetryAfterFailure()
        Failures += 1
        _state &= ". Retry in 15s."
        _currentTask.Status = _state
        For i = 0 To 14
            Thread.Sleep(1000)
            _state = "Retry in " & 15 - (i + 1) & ". Try: " & Failures
            _currentTask.Status = _state
            RaiseEvent ProgressChanged()
        Next
    End Sub

    Private Sub tcp_ReportProgress(Progress As Double) Handles tcp.ReportProgress
        ' For split files the progress is finished parts plus the share of the current part, e.g.
        ' 4 parts with 1 finished and a current progress of 50 give 25 + 12.5 = 37.5.
        If _currentTask.NumberOfParts > 0 Then
            _currentTask.Progress = CDbl(_currentTask.NumberOfFinishedParts) / CDbl(_currentTask.NumberOfParts) * 100 +
                Progress / _currentTask.NumberOfParts
        Else
            _currentTask.Progress = Progress
        End If
        RaiseEvent ProgressChanged()
    End Sub

    ''' <summary>
    ''' This function must change the bandwidth that one can upload.
    ''' </summary>
    ''' <param name="d">speed in bs</param>
    ''' <remarks></remarks>
    Public Sub changeBandwidth(d As Double)
        Try
            ' Updates the settings of every queued task; any exception during the loop is ignored.
            For Each kvp In _taskList
                kvp.Value.RemoteSettings.BandWidth = d
            Next
        Catch ex As Exception

        End Try
        ' Also updates the live connection, so the change applies to a transfer already under way.
        If Not Equals(Nothing, tcp) Then
            tcp.Settings.BandWidth = d
        End If
    End Sub


    Public ReadOnly Property FileProgress
        Get
            ' Reads the task the worker took most recently; before the first task it is Nothing.
            Return _currentTask.Progress
        End Get
    End Property

    Public ReadOnly Property FileState
        Get
            Return _state
        End Get
    End Property

    Public Event ClearTerminal As TerminalTextMessenger.ClearTerminalEventHandler Implements TerminalTextMessenger.ClearTerminal
    Public Event newTerminalTextMessage As TerminalTextMessenger.newTerminalTextMessageEventHandler Implements TerminalTextMessenger.newTerminalTextMessage

End Class
End Namespace
