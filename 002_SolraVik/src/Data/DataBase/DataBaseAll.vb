' Keeps one CyzDirManager per source folder and runs all of their database work on a single
' background scanner thread. UpdateSourceFolders compares the requested folders with the current
' dictionary and queues InitFolder, FolderChanged and FolderGone commands. The managers call back
' through IDirManagerCallBack, which either queues more commands or re-raises their results as
' this class's events. The scanner drains the queue, rescans unfinished folders after a
' five-second rest, and can be parked by pauseScanner until resumeScanner is called. _dbDict is
' locked when folders are added, removed, listed or disposed.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Collections.Concurrent
Imports System.Threading
Imports System.Data

Imports log4net

Namespace Data.DataBase
    Public Class DataBaseAll
        Implements IDisposable
        Implements IDirManagerCallBack
        
        
        Private Shared _log As ILog = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        
        'This list is used for storing all the information of files that only located on remote dalrenia.
        'The list is not used by DataBase. At the GUI different form has to extend the _remoteOnly by themselves.
        Private _remoteOnly As List(Of SolraVik.Data.DataBase.File) = New List(Of SolraVik.Data.DataBase.File)
        
        
        

        ''' <summary>
        ''' Event is only fired when a scan is completed.
        ''' </summary>
        Public Event NewEntriesAdded(entries As List(Of DataRow))

        ''' <summary>
        ''' Forwarded from EntryUpdated when a folder manager reports a changed row.
        ''' </summary>
        Public Event NewEntryUpdated(r As DataRow)

        Public Event NewEntryDeleted(file As String)

        Public Event NewEntryError(file As String, errorMsg As String)

        Public Event SourceFoldersChanged()

        
        ''' <summary>
        ''' Declared WithEvents so that client_ls receives its ls replies; the same client is also
        ''' handed to every CyzDirManager created here.
        ''' </summary>
        Private WithEvents _client As SolraVik.Remote.FileClient
        
        Private ReadOnly _idFileMap As ConcurrentDictionary(Of Integer, String) = New ConcurrentDictionary(Of Integer, String)
        Private ReadOnly _fileIdMap As ConcurrentDictionary(Of String, Integer) = New ConcurrentDictionary(Of String, Integer)
        ''' <summary>
        ''' Shared, so ids from NextFileIdId are unique across all instances in the process.
        ''' </summary>
        Private Shared _fileIdCtr As Integer = 0

        ''' <summary>
        ''' This flag and the two events form the pause handshake. The flag is the request the
        ''' scanner reads, scannerPausedEvent is set by the scanner once it is parked, and
        ''' scannerWaitFinishedEvent is set by resumeScanner to let it go on.
        ''' </summary>
        Private pauseScannerBool As Boolean
        Private scannerPausedEvent As ManualResetEvent = New ManualResetEvent(False)
        Private scannerWaitFinishedEvent As ManualResetEvent = New ManualResetEvent(False)
        
        Private _DBFolders As GUI.DBFolders


#Region "IDispose"

        private disposedValue As Boolean

        ''' <summary>
        ''' Setting _stopScanner and signalling _cmdAvailable wakes the scanner from its 500 ms wait
        ''' so it leaves its loop. Join is skipped when Dispose runs on the scanner thread itself,
        ''' because a thread joining itself would block forever. Managers are disposed only after
        ''' the scanner has stopped, so none is disposed while it is being scanned.
        ''' </summary>
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then 
                _stopScanner = True
                _cmdAvailable.Set()
                If disposing Then
                    If Thread.CurrentThread IsNot _scannerThread Then
                        _scannerThread.Join()
                    End If
                    SyncLock _dbDict
                        For Each dbMan In _dbDict.Values
                            dbMan.Dispose()
                        Next
                        _dbDict.Clear()
                    End SyncLock
                End If
                
            End If
            ' Set even when disposing is False, so a second call does nothing.
            Me.disposedValue = true
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(true)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


        
        Public Sub New()
            ' The dictionary must exist before the scanner starts, because the scanner locks on
            ' it.
            _dbDict = CreateDbDictionary
            
            _client = New SolraVik.Remote.FileClient
            
            _scannerThread = New Thread(New ThreadStart(AddressOf ScannerThreadMain))
            ' A background thread does not keep the process alive. No folders are scanned until
            ' UpdateSourceFolders supplies some.
            _scannerThread.IsBackground = True
            _scannerThread.Start()
        End Sub

       
        ''' <summary>
        ''' Pause the scanner because some other GUI thread wants to remove data from the database
        ''' Must be carefully synchronized with resumeScanner because otherwise the program will start to lag!
        ''' </summary>
        Public Sub pauseScanner() 
#If DEBUG Then
            _log.Debug("Pausing Scanner")
#End If
            'Stop scanner and other events asap so we can safely remove data and change other things
            scannerPausedEvent.Reset()
            pauseScannerBool = True
            scannerPausedEvent.WaitOne()
        End Sub

        ''' <summary>
        ''' Resume the scanner after the other GUI thread is done with color scheme change etc.
        ''' </summary>
        Public Sub resumeScanner()  'Just for synchronisation
#If DEBUG Then
            _log.Debug("Resuming Scanner")
#End If
            ' The scanner resets this event itself once it has been released.
            scannerWaitFinishedEvent.Set()
        End Sub
                                
        ''' <summary>
        ''' The caller's list is changed in place when the data-cloud folder is appended. Folders
        ''' are matched case-insensitively.
        ''' </summary>
        Public Sub UpdateSourceFolders( sourceFolders As List(Of String) )
            _log.DebugFormat("UpdateSourceFolders(sourceFolders.Count={0})", sourceFolders.Count)
            
            'Add drones datacloud directory to source folders if not contained and if in LiveStream or AutoStream mode
            If _client.Remotesettings.Mode <> SolraVik.Remote.Mode.OfflineMode AndAlso _client.Remotesettings.Mode <> SolraVik.Remote.Mode.NoRemote AndAlso sourceFolders.findIndex(Function(nm) nm.Equals(Dirs.stdDataCloudDirPath, StringComparison.OrdinalIgnoreCase)) < 0 Then
                If Not Directory.Exists(Dirs.stdDataCloudDirPath) Then
                    Directory.CreateDirectory(Dirs.stdDataCloudDirPath)
                End If
                
                sourceFolders.Add(Dirs.stdDataCloudDirPath)
            End If            
            
            SyncLock _dbDict
            
                Dim oldFolders() As String = _dbDict.Keys.ToArray()
                ' Both arrays are sorted with the same ordinal ignore-case rule that
                ' String.Compare uses below, so a single merge walk pairs them. For example, old
                ' {A, C} and new {B, C}: A<B marks A gone, C>B adds B, then C=C keeps C.
                Array.Sort(oldFolders, StringComparer.OrdinalIgnoreCase )
                Dim newFolders() As String = sourceFolders.ToArray()
                Array.Sort(newFolders, StringComparer.OrdinalIgnoreCase)
                
                Dim iOld As Integer = 0
                Dim iNew As Integer = 0
                ' FolderChanged commands are held back and queued after all InitFolder commands,
                ' so in the FIFO queue every new database is initialised before any folder scan.
                Dim foldersCheck As List(Of ScanCommand) = New List(Of ScanCommand)
                While iOld < oldFolders.Length AndAlso iNew < newFolders.Length
                    Dim c As Integer = String.Compare( oldFolders(iOld), newFolders(iNew), StringComparison.OrdinalIgnoreCase )
                    If c < 0 Then
                        ProcessFolderGone( _dbDict(oldFolders(iOld))  )
                        iOld += 1
                    ElseIf c = 0 Then
                        ' The folder is requested again but was marked gone earlier. A fresh
                        ' manager replaces the old one, and the pending FolderGone command will
                        ' not remove the new entry (see the ReferenceEquals test in the scanner).
                        If _dbDict(oldFolders(iOld)).IsFolderGone  Then
                            Dim dirMan = New CyzDirManager(newFolders(iNew), "cyzDB.db", _client, Me)
                            _dbDict(newFolders(iNew)) = dirMan
                            _cmdQueue.Enqueue( New ScanCommand( ScanCommand_t.InitFolder, dirMan) )
                            foldersCheck.Add( New ScanCommand( ScanCommand_t.FolderChanged, dirMan ) )
                        End If
                        iOld += 1
                        iNew += 1
                    Else 'c>0 
                        ' The ContainsKey test stops a folder listed twice in sourceFolders from
                        ' getting a second manager.
                        If Not _dbDict.ContainsKey(newFolders(iNew)) Then
                            Dim dirMan = New CyzDirManager(newFolders(iNew), "cyzDB.db", _client, Me)
                            _dbDict(newFolders(iNew)) = dirMan
                            _cmdQueue.Enqueue( New ScanCommand( ScanCommand_t.InitFolder, dirMan) )
                            foldersCheck.Add( New ScanCommand( ScanCommand_t.FolderChanged, dirMan ) )
                        End If    
                        iNew += 1
                    End If
                End While                    
                    
                ' Old folders left after the walk are no longer requested.
                While iOld < oldFolders.Length
                    ProcessFolderGone( _dbDict(oldFolders(iold))  )
                    iOld += 1
                End While
                
                ' New folders left after the walk have no old counterpart.
                While iNew < newFolders.Length
                    If Not _dbDict.ContainsKey(newFolders(iNew)) Then
                        Dim dirMan = New CyzDirManager(newFolders(iNew), "cyzDB.db", _client, Me)
                        _dbDict(newFolders(iNew)) = dirMan
                        _cmdQueue.Enqueue( New ScanCommand( ScanCommand_t.InitFolder, dirMan) )
                        foldersCheck.Add( New ScanCommand( ScanCommand_t.FolderChanged, dirMan ) )
                    End If
                    iNew += 1
                End While
                                
                For Each cmd In foldersCheck
                    _cmdQueue.Enqueue( cmd) 'Add a FolderChanged command for every new folder
                Next                
            End SyncLock
            
            ' One signal wakes the scanner for everything queued above.
            _cmdAvailable.Set()    


            If _client.Remotesettings.Mode <> SolraVik.Remote.Mode.OfflineMode AndAlso _client.Remotesettings.Mode <> SolraVik.Remote.Mode.NoRemote Then
                ' The reply arrives later through the client's ls event and client_ls.
                _client.RequestFileList()
            End If
        End Sub

        ''' <summary>
        ''' This function is used for handling newly created subfolders.
        ''' </summary>
        ''' <param name="path"></param>
        Public Sub newSubFolderCreated(path As String) Implements IDirManagerCallBack.newSubFolderCreated
            ' The path is not used; subscribers are only told that the folder set changed.
            RaiseEvent SourceFoldersChanged()            
        End Sub

        ''' <summary>
        ''' Runs under the _dbDict lock. The manager is marked at once so that a later update can
        ''' tell it is gone, while removal and disposal are left to the scanner thread.
        ''' </summary>
        Private Sub ProcessFolderGone( dir As CyzDirManager )
            _log.DebugFormat( "ProcessFolderGone(dir.Folder={0})", dir.Folder )
            dir.MarkFolderGone()
            _cmdQueue.Enqueue( New ScanCommand( ScanCommand_t.FolderGone, dir ) )
        End Sub


        Public Sub updateRemote()
            ' Uses the same mode test as UpdateSourceFolders.
            If RemoteClient.Remotesettings.Mode <> SolraVik.Remote.Mode.OfflineMode AndAlso RemoteClient.Remotesettings.Mode <> SolraVik.Remote.Mode.NoRemote then
                _client.RequestFileList()
            End If
            
        End Sub

        Public ReadOnly Property RemoteClient() As Remote.FileClient
            Get
                Return _client
            End Get
        End Property

        Private Sub client_ls(f As Remote.RFile.FileList) Handles _client.ls
            checkremoteList(f.FileManager.Files)
        End Sub


        

        

        Private Function TryUpdateUploadedFlag(filename As String) As Boolean
            ' Asks each manager in turn and stops at the first that reports success; returns False
            ' if none does, including when there are no folders.
            For Each kvp In _dbDict
                If kvp.Value.TryUpdateUploadedFlag(filename) Then
                    Return True
                End If
            Next
            Return False
        End Function

        Private Sub checkremoteList( remoteonlyfiles_new As List(Of SolraVik.Data.DataBase.File) )
                
        End Sub


        Public Property DBFolders() As GUI.DBFolders
            Get
                Return _DBFolders
            End Get
            Set(value As GUI.DBFolders)
                _DBFolders = value
            End Set
        End Property


        
        ''' <summary>
        ''' Returns a copy made under the lock, so callers can enumerate it while the scanner
        ''' removes folders.
        ''' </summary>
        Public ReadOnly Property SourceFolders() As List(Of String)
            Get
                Dim result As List(Of String)
                SyncLock _dbDict
                    result = _dbDict.Keys.ToList()
                End SyncLock
                Return result
            End Get
        End Property


        ''' <summary>
        ''' Set by the scanner thread and never reset to False.
        ''' </summary>
        Private _InitDone As Boolean = False
        Public ReadOnly Property InitDone() As Boolean
            Get
                Return _InitDone
            End Get
        End Property

        Private _scannerThread As Thread
        Private _stopScanner As Boolean = False
        

        ''' <summary>
        ''' The scanner handles only InitFolder, FolderChanged and FolderGone; any other value that
        ''' reaches it throws.
        ''' </summary>
        Private Enum ScanCommand_t
            Invalid
            FolderChanged
            FolderGone
            InitFolder
            CheckRows
        End Enum

        ''' <summary>
        ''' The DirMan reference is compared by identity, both when duplicate commands are dropped
        ''' and when a FolderGone entry is removed.
        ''' </summary>
        Private Class ScanCommand
            Public ReadOnly Cmd As ScanCommand_t
            
            Public ReadOnly DirMan As CyzDirManager
            
            Public Sub New( c As ScanCommand_t, dm As CyzDirManager )
                Me.Cmd = c
                Me.DirMan = dm
            End Sub
        End Class

        ''' <summary>
        ''' Filled by GUI threads and manager callbacks, and drained only by the scanner thread.
        ''' </summary>
        Private _cmdQueue As ConcurrentQueue(Of ScanCommand) = New ConcurrentQueue(Of ScanCommand)
        ''' <summary>
        ''' Several Set calls made before the scanner waits collapse into one wake-up. Nothing is
        ''' lost, because each wake-up drains the whole queue.
        ''' </summary>
        Private _cmdAvailable As AutoResetEvent = New AutoResetEvent(false)


        ''' <summary>
        ''' One method serves two interface members.
        ''' </summary>
        Public Sub EntriesAdded(rows As List(Of DataRow)) Implements IDirManagerCallBack.NewEntriesAdded, IDirManagerCallBack.EntriesAdded
            RaiseEvent NewEntriesAdded(rows)
        End Sub

        Public Sub EntryDeleted(file As String) Implements IDirManagerCallBack.EntryDeleted
            RaiseEvent NewEntryDeleted(file)
        End Sub
        
        Public Sub EntryUpdated(r As DataRow) Implements IDirManagerCallBack.EntryUpdated
            RaiseEvent NewEntryUpdated(r)
        End Sub
        
        Public Sub EntryError(file As String, errorMsg As String) Implements IDirManagerCallBack.EntryError
            RaiseEvent NewEntryError(file, errorMsg)
        End Sub
        
        ''' <summary>
        ''' May be called from any thread. The command is queued and the scanner is woken.
        ''' </summary>
        Public Sub FolderChanged( sender As CyzDirManager) Implements IDirManagerCallBack.FolderChanged
            _log.DebugFormat("FolderChanged(sender={0})", sender)        
            _cmdQueue.Enqueue( New ScanCommand( ScanCommand_t.FolderChanged, sender) )
            _cmdAvailable.Set()        
        End Sub
        
        
        Public Sub FolderGone( sender As CyzDirManager) Implements IDirManagerCallBack.FolderGone              
            _log.DebugFormat("FolderGone(sender={0})", sender)
            _cmdQueue.Enqueue( New ScanCommand( ScanCommand_t.FolderGone, sender) )
            _cmdAvailable.Set()
        End Sub      

        Private _dbDict As Dictionary(Of String, CyzDirManager)

        Private Shared Function CreateDbDictionary() As Dictionary(Of String, CyzDirManager)
            ' Keys ignore case, so "C:\Data" and "c:\data" are one folder, matching the sort used
            ' in UpdateSourceFolders.
            Return New Dictionary(Of String, CyzDirManager) (StringComparer.OrdinalIgnoreCase)
        End Function
        
                
        Private Sub ScannerThreadMain( )
            ThreadContext.Properties("Thread") = "DataBaseAll.ScannerThreadMain"
        
            Dim changedFolders As List(Of ScanCommand) = New List(Of ScanCommand)
            Dim ln As DateTime
            ' ln is the time of the most recent unfinished scan in any folder, so each new
            ' unfinished scan postpones every pending retry by another five seconds.
            Dim  MIN_REST_TIME As TimeSpan = TimeSpan.FromSeconds(5)
            Dim checkedRowsCtr As Integer = 0
            
            While Not _stopScanner
                ' The flag is cleared before parking, so one pause request parks the scanner only
                ' once.
                If pauseScannerBool Then
                    pauseScannerBool = False
                    scannerPausedEvent.Set() 'Tell the other thread that the scanner is paused and changes can be made
                    scannerWaitFinishedEvent.WaitOne() 'Wait until other thread is finished
                    scannerWaitFinishedEvent.Reset() 'Set to unsignalled for future applications
                End If
                
                

                ' Times out after 500 ms even without a signal, so the InitDone counter and
                ' delayed retries still advance while the queue is idle.
                _cmdAvailable.WaitOne(500)
                ' After an InitFolder, the counter goes 1, then 2 on the next pass, and on the
                ' following pass InitDone is set. That is two wait cycles after the last
                ' InitFolder was processed.
                If checkedRowsCtr = 2 Then
                    _InitDone = True
                    checkedRowsCtr = 0
                ElseIf checkedRowsCtr = 1 Then
                    checkedRowsCtr += 1
                End If
                
                If _stopScanner Then
                    Exit While
                End If
                
                Dim cmd As ScanCommand = Nothing
                While _cmdQueue.TryDequeue(cmd)
                    _log.DebugFormat("Processing command: {0} - '{1}'", cmd.Cmd, cmd.DirMan.Folder)        
                    
                    'Remove multiple requests for same command/dirMan
                    Dim cmd1 As ScanCommand = Nothing
                    Dim cmd2 As ScanCommand = Nothing
                    ' Drops only identical commands that directly follow at the head of the queue.
                    ' For example, [Changed A, Changed A, Gone A, Changed A] runs Changed A, then
                    ' Gone A, then Changed A.
                    While _cmdQueue.TryPeek(cmd1) AndAlso cmd1.Cmd = cmd.Cmd AndAlso ReferenceEquals(cmd1.DirMan, cmd.DirMan)
                        _cmdQueue.TryDequeue(cmd2)
                    End While
                    
                    'For FolderChanged aways add a FolderChanged command to changedFolder with a small delay to check the folder one last time...
                    Select Case( cmd.Cmd )
                    Case ScanCommand_t.InitFolder
                        cmd.DirMan.InitializeDb()
                        checkedRowsCtr = 1
                    Case ScanCommand_t.FolderChanged
                        ' A False result means the folder needs another look, so it is kept for a
                        ' delayed retry.
                        If Not cmd.DirMan.ScanFolderForChanges() Then
                            changedFolders.Add(cmd)
                            ln = DateTime.Now
                        End If

                    Case ScanCommand_t.FolderGone
                        SyncLock _dbDict
                            Dim current As CyzDirManager = Nothing
                            ' The entry is removed only if it still refers to this exact manager.
                            ' A replacement created by UpdateSourceFolders in the meantime stays
                            ' in place.
                            If _dbDict.TryGetValue(cmd.DirMan.Folder, current) AndAlso ReferenceEquals(current, cmd.DirMan) Then
                                _dbDict.Remove(cmd.DirMan.Folder)
                            End If
                        End SyncLock
                        cmd.DirMan.FolderGone()
                        cmd.DirMan.Dispose()
                    Case Else
                        Throw New Exception( String.Format( "Unknown Scanner command: '{0}')", cmd.Cmd) )            
                    End Select
                    
                    ' Stops draining so that the pause check at the top of the loop runs promptly;
                    ' the remaining commands stay queued.
                    If pauseScannerBool Then
                        Exit While 'Exit While [_cmdQueue.TryDequeue(cmd)]
                    End If
                End While
                
                ' The list is swapped first, so folders that are still unfinished collect in a new
                ' list and wait another full rest period.
                If changedFolders.Count>0 AndAlso  DateTime.Now-ln > MIN_REST_TIME Then
                    'Then change folder with delay to check folder one last time
                    Dim tmpChangedFolder As List(Of ScanCommand) = changedFolders
                    changedFolders = New List(Of ScanCommand)
                    For Each cf In tmpChangedFolder
                        _log.DebugFormat("Processing delayed command: {0} - '{1}'", cf.Cmd, cf.DirMan.Folder)        
                        Select Case(cf.Cmd)
                        Case ScanCommand_t.InitFolder
                            ' Only FolderChanged commands are ever added to changedFolders.
                            Throw New Exception("Only FolderChanged commands can be in the command queue" )
                        Case ScanCommand_t.FolderChanged
                            If Not cf.DirMan.ScanFolderForChanges() Then
                                changedFolders.Add(cf)
                                ln = DateTime.Now
                            End If
                        Case ScanCommand_t.FolderGone
                            Throw New Exception("Only FolderChanged commands can be in the command queue" )
                        Case Else
                            Throw new Exception(string.Format( "Unknown Scanner command: '{0}')", cf.Cmd))     
                        End Select
                    Next
                End If
            End While
        End Sub

        
        Public Function NextFileIdId() As Integer Implements IDirManagerCallBack.NextFileIdId
            ' Interlocked makes concurrent callers get distinct ids; the first id handed out is 1.
            Return Interlocked.Increment(_fileIdCtr)
        End Function
    End Class
End Namespace
