Option Strict On
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports CytoDB
Imports log4net

Namespace Data.DataBase


    ''' <summary>
    ''' Tracks the *.cyz files at the top level of one folder in a cyzDB and in the name/id maps,
    ''' and reports changes through IDirManagerCallBack. The watchers stay off until InitializeDb
    ''' runs.
    ''' </summary>
    Public Class CyzDirManager
        Implements IDisposable

        Public Const DBHeader_FileName As String = "File name"
        Public Const DBHeader_Folder As String = "Folder"
        Public Const DBHeader_FolderPath As String = "Folder path"

        Public Const DBHeader_File_size As String = "File size"
        Public Const DBHeader_Date_modified As String = "Date modified"
        Public Const DBHeader_Date_created As String = "Date created"
        Public Const DBHeader_Last_used As String = "Last accessed"

        Public Const DBHeader_Serial As String = "Serial number"
        Public Const DBHeader_Machine As String = "Machine"
        Public Const DBHeader_MeasurementStartTime As String = "Start"
        Public Const DBHeader_Concentration As String = "Concentration"

        Public Const DBHeader_nParticles As String = "Particles"
        Public Const DBHeader_nPics As String = "Pictures"
        Public Const DBHeader_Uploaded As String = "Uploaded"

        ''' <summary>
        ''' HResult of an IOException raised when another process holds the file open.
        ''' </summary>
        Public Const HR_ERROR_SHARING_VIOLATION As Integer = -2147024864 'ERROR_SHARING_VIOLATION, //0x20

        Private Shared _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        Private _disposed As Boolean
        Private _folderGone As Boolean = False
        Private WithEvents _directoryWatcher As FileSystemWatcher
        Private WithEvents _directorySelfWatcher As FileSystemWatcher

        Private ReadOnly _callback As IDirManagerCallBack
        Private ReadOnly _folder As String
        Private ReadOnly _dbName As String
        Private ReadOnly _dbFullPath As String
        Private ReadOnly _db As cyzDB

        ''' <summary>
        ''' Both maps must stay exact inverses of each other: name to id and id to name.
        ''' cleanDeletedFile removes from both.
        ''' </summary>
        Private ReadOnly _idFileMap As New ConcurrentDictionary(Of Integer, String)
        Private ReadOnly _fileIdMap As New ConcurrentDictionary(Of String, Integer)

        ''' <summary>
        ''' Create a new CyzDirManager object.  It will not watch contained files
        ''' until InitializeDb() is called.
        ''' </summary>
        ''' <param name="folderName">Folder that contains the cyz files</param>
        ''' <param name="dbName">Database file name</param>
        Public Sub New(ByVal folderName As String, dbName As String, client As Remote.FileClient, callback As IDirManagerCallBack)
            _log.DebugFormat("New(folderName={0}, dbName={1})", folderName, dbName)
            _folder = folderName
            _dbName = dbName
            _dbFullPath = Path.Combine(_folder, _dbName)
            _callback = callback
            ' Every name is watched. The handlers filter by the .cyz extension and by directories.
            _directoryWatcher = New FileSystemWatcher(_folder, "*")

            ' SELF - DELETE?
            ' RENAME?
            If Not String.IsNullOrEmpty(System.IO.Path.GetDirectoryName(_folder)) Then
                _directorySelfWatcher = New FileSystemWatcher(Path.GetDirectoryName(_folder), Path.GetFileName(_folder))
            End If

            _db = New cyzDB(_folder, dbName)
        End Sub

        ''' <summary>
        ''' Tell us our directory has gone away
        ''' </summary>
        Public Sub MarkFolderGone()
            _folderGone = True
        End Sub

        ''' <summary>
        ''' Determine if our folder no longer exists
        ''' </summary>
        ''' <returns></returns>
        Public Function IsFolderGone() As Boolean
            Return _folderGone
        End Function

        ''' <summary>
        ''' Attributes are read first to tell a new folder from a file. A path that cannot be read
        ''' is ignored.
        ''' </summary>
        Private Sub DirContent_Created(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles _directoryWatcher.Created
            Dim fa As FileAttributes = Nothing

            Try
                fa = System.IO.File.GetAttributes(e.FullPath)
            Catch ex As Exception
                ' can't pay any attention if we can't even read it
                Return
            End Try

            ' If it's a directory, and we don't have it, add it
            If fa.HasFlag(FileAttributes.Directory) Then
                _callback.newSubFolderCreated(e.FullPath)

                ' If it's a CYZ file, or something we might be waiting for, add it
            Else
                If Path.GetExtension(e.FullPath).ToLower() = ".cyz" Then
                    If _folderGone OrElse _disposed Then
                        Return
                    End If
                    ' No row is touched here; working out what changed is left to
                    ' ScanFolderForChanges.
                    _callback.FolderChanged(Me)
                End If
            End If
        End Sub

        Private Sub DirContent_Deleted(ByVal sender As Object, ByVal e As FileSystemEventArgs) Handles _directoryWatcher.Deleted

            ' If it's a CYZ file, or something we might be waiting for, remove it
            If Path.GetExtension(e.FullPath).ToLower() = ".cyz" Then
                If _folderGone OrElse _disposed Then
                    Return
                End If
                _callback.FolderChanged(Me)
            End If
        End Sub

        Private Sub DirContent_Renamed(ByVal sender As Object, ByVal e As RenamedEventArgs) Handles _directoryWatcher.Renamed

            If _folderGone OrElse _disposed Then Return

            ' If its a CYZ file, we need to remove the old and add the new
            If (Path.GetExtension(e.FullPath).ToLower() = ".cyz" Or Path.GetExtension(e.OldFullPath).ToLower() = ".cyz") Then
                _callback.FolderChanged(Me)

                'If a directory is renamed, we have to add it to the list
            ElseIf Directory.Exists(e.FullPath) Then
                _callback.newSubFolderCreated(e.FullPath)
            End If
        End Sub

        ''' <summary>
        ''' Only reports to the owner; _folderGone is not set here.
        ''' </summary>
        Private Sub Dir_Deleted(sender As Object, e As FileSystemEventArgs) Handles _directorySelfWatcher.Deleted
            If _folderGone OrElse _disposed Then Return
            _callback.FolderGone(Me)
        End Sub

        Private Sub Dir_Renamed(sender As Object, e As RenamedEventArgs) Handles _directorySelfWatcher.Renamed
            If _folderGone OrElse _disposed Then Return
            _callback.FolderGone(Me)
        End Sub

        Public Function GetEmptyDbRow() As DataRow
            Return _db.getNewRow()
        End Function

        ''' <summary>
        ''' Request that the managed database be updated that the file with the given name
        ''' has been uploaded.
        ''' </summary>
        ''' <param name="filename">just the filename, not full path</param>
        ''' <returns>True if successful, false if we couldn't find the file.</returns>
        Public Function TryUpdateUploadedFlag(filename As String) As Boolean
            Dim row As DataRow = _db.GetFileRow(filename)
            If row Is Nothing Then Return False
            ' A row already marked uploaded returns True without a second EntryUpdated.
            If CBool(row.Item(DBHeader_Uploaded)) Then Return True
            row.Item(DBHeader_Uploaded) = True
            _callback.EntryUpdated(row)
            Return True
        End Function

        Public Sub InitializeDb()
            If _folderGone OrElse _disposed Then Return

            ' A database that throws CytoDbException is ignored. Rows missing from it are rebuilt
            ' from file info in GenerateFileListAndMapping.
            If System.IO.File.Exists(_dbFullPath) Then
                Try
                    ' We already have the DB, load it up and compare it to the file data.
                    _db.loadExistingCyzDB()

                Catch ex As CytoDbException
                    ' incorrect already filled database. generate a new one.
                End Try
            End If

            ' If listing fails, the error is logged and the watchers are still turned on.
            Try
                GenerateFileListAndMapping()
            Catch ex As Exception
                _log.Error(String.Format("Listing folder '{0}' failed", _folder), ex)
            End Try
            Try
                EnableWatcherEvents()
            Catch ex As Exception
                _log.Error(String.Format("Watching folder '{0}' failed", _folder), ex)
            End Try
        End Sub

        Private Sub EnableWatcherEvents()
            _directoryWatcher.EnableRaisingEvents = True
            If (_directorySelfWatcher IsNot Nothing) Then
                _directorySelfWatcher.EnableRaisingEvents = True
            End If
        End Sub

        Private Sub DisableWatcherEvents()
            _directoryWatcher.EnableRaisingEvents = False
            If (_directorySelfWatcher IsNot Nothing) Then
                _directorySelfWatcher.EnableRaisingEvents = False
            End If
        End Sub

        ''' <summary>
        ''' Called when we notice our folder is gone.  Disable our watchers and
        ''' mark events for all of our files to indicate they are gone.
        ''' </summary>
        Public Sub FolderGone()
            If _disposed Then Return
            _log.DebugFormat("FolderGone() - '{0}'", Folder)
            DisableWatcherEvents()
            ' Each row of the "Files" table is reported as deleted using its stored folder path.
            ' The id maps and the database are left unchanged.
            For Each row As DataRow In _db.data.Tables("Files").Rows
                _callback.EntryDeleted(Path.Combine(CType(row(DBHeader_FolderPath), String), CType(row(DBHeader_FileName), String)))
            Next
        End Sub

        ''' <summary>
        ''' Determine which files are new, which are missing, 
        ''' and which exist and should be cross-checked with our DB
        ''' </summary>
        ''' <param name="newFiles">receives all files on disk that do not have
        ''' corresponding entries in our ID/file name map.</param>
        ''' <param name="deletedFiles">Receives all files we knew about which are
        ''' no longer on disk</param>
        ''' <param name="existingFiles">Files which exist both on disk and in our ID/file name map</param>
        Private Sub ClassifyFiles(newFiles As List(Of String), deletedFiles As List(Of String), existingFiles As List(Of String))
            ' Find all files on disk and all files in ID/file name map.  Sort both.
            Dim filesOnDisk(-1) As String
            ' If listing fails, nothing is classified and the lists stay empty.
            Try
                filesOnDisk =
                    Directory.GetFiles(_folder, "*.cyz").Select(Function(fullPath) Path.GetFileName(fullPath)).ToArray()
            Catch ex As Exception
                ' Sometimes, we occasionally still get invalid name exceptions when specifying an empty array to GetFiles()
                _log.Warn(String.Format("Listing folder '{0}' failed", _folder), ex)
                Return
            End Try
            ' Array.Sort here and CompareTo in the merge below both use the current culture's
            ' string order. The merge only works if both lists share one order.
            Array.Sort(filesOnDisk)

            ' A snapshot of the keys; changes made after this point are not seen here.
            Dim filesInTracker As String() = _fileIdMap.Keys.ToArray()
            Array.Sort(filesInTracker)

            ' Walk both sorted lists simultaneously, comparing the head of each
            Dim trackerIdx As Integer = 0
            Dim trackerLimit As Integer = filesInTracker.Count
            Dim filesOnDiskIdx As Integer = 0
            Dim filesOnDiskLimit As Integer = filesOnDisk.Count
            While (trackerIdx < trackerLimit) AndAlso (filesOnDiskIdx < filesOnDiskLimit)
                ' Example: tracker [a, c] and disk [b, c] give a as deleted, b as new and c as
                ' existing.
                Select Case filesInTracker(trackerIdx).CompareTo(filesOnDisk(filesOnDiskIdx))
                    Case Is < 0
                        ' disk sorts greater, so the current file is gone.
                        deletedFiles.Add(filesInTracker(trackerIdx))
                        trackerIdx += 1
                    Case 0
                        ' both exist.  Bump both indexes. Stash this for later work.
                        existingFiles.Add(filesInTracker(trackerIdx))
                        trackerIdx += 1
                        filesOnDiskIdx += 1
                    Case Else
                        ' this file is new.  Stash it away and try the next
                        newFiles.Add(filesOnDisk(filesOnDiskIdx))
                        filesOnDiskIdx += 1
                End Select
            End While

            ' If we exhausted the files on disk, the rest are deleted
            While (trackerIdx < trackerLimit)
                deletedFiles.Add(filesInTracker(trackerIdx))
                trackerIdx += 1
            End While

            ' If we exhausted the tracker file list, the rest of the files on disk are all new.
            While (filesOnDiskIdx < filesOnDiskLimit)
                newFiles.Add(filesOnDisk(filesOnDiskIdx))
                filesOnDiskIdx += 1
            End While
        End Sub

        ''' <summary>
        ''' Save the database to disk, ignoring access errors
        ''' </summary>
        Private Sub SafeSaveDb()
            Try
                _db.writeToFolder()
            Catch ex As UnauthorizedAccessException

            End Try
        End Sub

        ''' <summary>
        ''' Delete the database file, ignoring access errors.
        ''' </summary>
        Private Sub SafeDeleteDb()
            Try
                _db.DeleteCurrentDatabaseFile(_folder)
            Catch ex As UnauthorizedAccessException

            End Try
        End Sub

        ''' <summary>
        ''' Scan the folder looking for any added, deleted, or modified files.
        ''' Announce changes to our owner via the callback interface
        ''' </summary>
        ''' <returns>False if a file could not be read because it is still in use, otherwise True</returns>
        Public Function ScanFolderForChanges() As Boolean
            Dim result As Boolean = True
            If _folderGone OrElse _disposed Then Return True
            Dim newFiles As New List(Of String)
            Dim deletedFiles As New List(Of String)
            Dim existingFiles As New List(Of String)
            ClassifyFiles(newFiles, deletedFiles, existingFiles)

            ' Create new rows for all new files. Add them and broadcast an event to our owner
            Dim resultList As New List(Of DataRow)
            For Each fileName As String In newFiles
                If _folderGone Then
                    Return True
                End If

                Dim fullPath As String = Path.Combine(_folder, fileName)
                Dim info As New FileInfo(fullPath)

                Dim row1 As DataRow = _db.getNewRow()
                row1.Item(DBHeader_FileName) = fileName
                row1.Item(DBHeader_Folder) = New DirectoryInfo(_folder).Name
                row1.Item(DBHeader_FolderPath) = info.DirectoryName
                ' Size is in decimal megabytes, so 2,500,000 bytes gives 2.5.
                row1.Item(DBHeader_File_size) = info.Length / 1000000.0
                row1.Item(DBHeader_Date_modified) = info.LastWriteTime
                row1.Item(DBHeader_Date_created) = info.CreationTime
                row1.Item(DBHeader_Last_used) = info.LastAccessTime

                ' Ids are assigned here so the later loop over newFiles can look them up.
                Dim Id As Integer = _callback.NextFileIdId()
                _fileIdMap(fileName) = Id
                _idFileMap(Id) = fileName

                resultList.Add(row1)
            Next
            If resultList.Count > 0 Then
                ' These rows hold only basic file info and are not added to the database. The loop
                ' over newFiles below scans each file into a separate row and adds that one.
                _callback.EntriesAdded(resultList)
            End If

            ' Deal with deleted files
            For Each deletedFile As String In deletedFiles
                If _folderGone Then
                    Return True
                End If
                ' These names came from _fileIdMap's keys in ClassifyFiles.
                Dim id As Integer = _fileIdMap(deletedFile)
                cleanDeletedFile(deletedFile, id)
            Next

            ' Scan all existing files for any that have changed
            Dim scanCount As Integer = 0
            For Each fileName As String In existingFiles
                If _folderGone Then
                    Return True
                End If
                scanCount = scanCount + 1

                Dim Id As Integer
                Try
                    Id = _fileIdMap(fileName)

                    ' The file is checked again because it may have gone since ClassifyFiles ran.
                    If Not My.Computer.FileSystem.FileExists(Path.Combine(_folder, fileName)) Then
                        cleanDeletedFile(fileName, Id)
                    Else
                        Dim row As DataRow = _db.GetFileRow(fileName)
                        If (row Is Nothing) Then
                            ' file just appeared in this folder, while not being tracked?
                            row = _db.getNewRow()

                            ' scan the file for it's basic information
                            _db.ScanFile(Path.Combine(_folder, fileName), row)
                            _db.AddFileRow(row)
                            SafeSaveDb()
                            _callback.EntryUpdated(row)

                        Else
                            ' Check if the update date is different
                            Dim row_DateModified As Object = row.Item(DBHeader_Date_modified)

                            ' Directory.GetLastWriteTime also works on a file path. The comparison
                            ' is exact, so any difference triggers a rescan.
                            If Directory.GetLastWriteTime(Path.Combine(_folder, fileName)) <> CType(row_DateModified, Date) Then
                                ' File is modified: scan again
                                _db.ScanFile(Path.Combine(_folder, fileName), row)
                                SafeSaveDb()
                                _callback.EntryUpdated(row)
                            End If
                        End If
                    End If
                Catch ex As FileNotFoundException
                    ' The file vanished while scanning: remove it
                    _log.WarnFormat("File: '{0}' not found: {1}", fileName, ex.Message)
                    ' Id was set before anything in the Try could throw a FileNotFoundException.
                    cleanDeletedFile(fileName, Id)
                Catch ex2 As IOException
                    ' A sharing violation means the file is still open elsewhere. The row is left
                    ' as it was and False is returned so the caller can scan again later.
                    If (ex2.HResult = HR_ERROR_SHARING_VIOLATION) Then
                        ' Writer still has this file open; likely reading a large file; ignore
                        result = False
                    Else
                        _log.Error(String.Format("File:{0}", fileName), ex2)
                        _callback.EntryError(Path.Combine(_folder, fileName), ex2.Message)
                    End If
                Catch ex1 As Exception
                    _log.Error(String.Format("File:{0}", fileName), ex1)
                    _callback.EntryError(Path.Combine(_folder, fileName), ex1.Message)
                End Try
            Next

            ' Scan all new files for basic information and
            ' add those files to database.
            For Each fileName As String In newFiles
                If _folderGone Then
                    Return True
                End If
                scanCount = scanCount + 1
                Dim Id As Integer
                Try
                    ' The first loop over newFiles mapped this name, so the lookup finds it.
                    Id = _fileIdMap(fileName)

                    Dim row As DataRow = _db.getNewRow()

                    ' scan the file for it's basic information
                    _db.ScanFile(Path.Combine(_folder, fileName), row)
                    _db.AddFileRow(row)
                    SafeSaveDb()
                    _callback.EntryUpdated(row)

                Catch ex As FileNotFoundException
                    _log.WarnFormat("File: '{0}' not found: {1}", fileName, ex.Message)
                    ' Id comes from the map on the first line of the Try, before scanning.
                    cleanDeletedFile(fileName, Id)
                Catch ex2 As IOException
                    If (ex2.HResult = HR_ERROR_SHARING_VIOLATION) Then
                        ' Writer still has this file open; likely reading a large file; ignore
                        result = False
                    Else
                        _log.Error(String.Format("File:{0}", fileName), ex2)
                        _callback.EntryError(Path.Combine(_folder, fileName), ex2.Message)
                    End If
                Catch ex As Exception
                    _log.Error(String.Format("File:{0}", fileName), ex)
                    _callback.EntryError(Path.Combine(_folder, fileName), ex.Message)
                End Try
            Next
            If Me._folderGone Then
                Return True
            End If

            ' When Tables(0) has no rows, the database file is deleted instead of saving an empty
            ' one.
            If _db.data.Tables(0).Rows.Count = 0 Then
                SafeDeleteDb()
            Else
                SafeSaveDb()
            End If

            Return result
        End Function

        Private Sub cleanDeletedFile(ByVal existFile As String, ByVal id As Integer)
            ' file no longer exists.  Remove it(if it exists) from our tracking maps
            _fileIdMap.TryRemove(existFile, id)
            _idFileMap.TryRemove(id, existFile)

            ' And notify the caller of the deletion
            _callback.EntryDeleted(Path.Combine(_folder, existFile))

            ' Remove the file from our database if it's there
            _db.RemoveRow(existFile)
        End Sub

        ''' <summary>
        ''' Generate a list of the available files in our folder.  If we have a database,
        ''' try to get information from that, otherwise generate a new one
        ''' </summary>
        Private Sub GenerateFileListAndMapping()
            ' Only the top level is listed; subfolders are reported to the owner instead.
            Dim files() As String = Directory.GetFiles(_folder, "*.cyz")
            Dim rowlist As New List(Of DataRow)

            For Each nextFile As String In files
                If _folderGone Then
                    Return
                End If

                Dim fileName As String = Path.GetFileName(nextFile)

                ' Every file found gets a fresh id, including those the database already knows.
                Dim id As Integer = _callback.NextFileIdId()

                ' For a known file, try to read file information from database
                ' Otherwise, there's no data in the database and skeleton row data is used
                Dim row As DataRow = _db.GetFileRow(fileName)

                ' Whether the row exists or not, add the file to the tracking maps
                _fileIdMap(fileName) = id
                _idFileMap(id) = fileName

                ' If there is no DB data for the file,
                If row Is Nothing Then
                    row = _db.getNewRow()
                    Dim fi As New FileInfo(nextFile)

                    ' Minimal information about a file
                    row.Item(DBHeader_FileName) = fileName
                    ' Folder name and path come from _folder here, while ScanFolderForChanges
                    ' takes the path from FileInfo.
                    row.Item(DBHeader_Folder) = Path.GetFileName(_folder)
                    row.Item(DBHeader_FolderPath) = _folder
                    row.Item(DBHeader_File_size) = fi.Length / 1000000.0
                    row.Item(DBHeader_Date_modified) = fi.LastWriteTime
                    row.Item(DBHeader_Date_created) = fi.CreationTime
                    row.Item(DBHeader_Last_used) = fi.LastAccessTime

                End If
                rowlist.Add(row)
            Next
            If rowlist.Count > 0 Then
                ' The rows are handed to the owner but not added to the database here.
                _callback.EntriesAdded(rowlist)
            End If
        End Sub

        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me._disposed Then
                If disposing Then
                    _directoryWatcher.Dispose()
                    If (_directorySelfWatcher IsNot Nothing) Then
                        _directorySelfWatcher.Dispose()
                    End If
                End If
            End If
            ' _disposed is set on every call. The event handlers check it, so late watcher events
            ' are dropped.
            Me._disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Niet wijzigen. Zet de opschoncode maar in de bovenstaande Dispose(disposing As Boolean)-methode.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public ReadOnly Property Folder As String
            Get
                Return _folder
            End Get
        End Property


    End Class

End Namespace
