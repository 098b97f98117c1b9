Namespace Data.DataBase
    ''' <summary>
    ''' What a CyzDirManager reports to its owner (DataBaseAll) about the files of its folder.
    ''' </summary>
    Public Interface IDirManagerCallBack
        ''' <summary>Rows with the basic file information of files found.</summary>
        Sub NewEntriesAdded(rows As List(Of DataRow))
        Sub EntriesAdded(rows As List(Of DataRow))
        ''' <summary>A row filled (again) from its scanned file.</summary>
        Sub EntryUpdated(r As DataRow)
        ''' <summary>Full path of a file gone from the folder.</summary>
        Sub EntryDeleted(file As String)
        Sub EntryError(file As String, errorMsg As String)
        ''' <summary>The folder content changed; the owner queues a scan of it.</summary>
        Sub FolderChanged(sender As CyzDirManager)
        Sub FolderGone(sender As CyzDirManager)
        Sub newSubFolderCreated(path As String)
        ''' <summary>A new id, unique in the process.</summary>
        Function NextFileIdId() As Integer
    End Interface
End Namespace
