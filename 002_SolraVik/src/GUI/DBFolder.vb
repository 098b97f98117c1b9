' Represents one folder whose .cyz files and subfolders are counted. FolderPath normalises the
' path on every assignment, including the one in the constructor, and FolderName lazily derives
' the last path segment from it. initAsync walks the tree on a worker thread through
' RecursiveScanFolders and stores the totals that nSubFolders and nFiles return. getSubFolders
' lists descendant paths through RecursiveScanForSubFolders. Both walks skip hidden and system
' folders and record a message for a folder that cannot be read instead of stopping.
Imports System.ComponentModel
Imports System.IO
Imports System.Threading.Thread
Imports System.Threading.Tasks

Namespace GUI

<Serializable>
Public Class DBFolder
    Private _folderPath As String
    ''' <summary>
    ''' Not serialized because it is only a cache; FolderName rebuilds it from _folderPath on the
    ''' first read.
    ''' </summary>
    <NonSerialized()> _
    Private _folderName As String
    Private _DisableFolder As Boolean = False
    Private _IncludeSubFolders As Boolean = True
    ''' <summary>
    ''' Stays "" until initAsync runs on an existing folder; it then holds a count as text, or "NA"
    ''' when subfolders are excluded.
    ''' </summary>
    Private _nSubfolders As String = ""
    ''' <summary>
    ''' -1 means the folder has not been counted yet, either because initAsync has not finished or
    ''' because the folder did not exist.
    ''' </summary>
    Private _nFiles As Integer = -1

    Sub New(ByVal f As String)
        Me.FolderPath = f
    End Sub
    ''' <summary>
    ''' Returns (all descendant folder paths, error messages), depth-first, with each folder listed
    ''' before its own descendants and the root itself excluded. A folder that cannot be listed adds
    ''' one message and contributes no children, and the walk continues. A hidden or system folder
    ''' is skipped together with its whole subtree.
    ''' </summary>
    Private Shared Function RecursiveScanForSubFolders(ByVal dirInf As DirectoryInfo) As Tuple(Of List(Of String), List(Of String))
        Dim subfolders As New List(Of String)
        Dim errorFolders As New List(Of String)
        Dim subDirs() As DirectoryInfo = Nothing
        Try
            subDirs = dirInf.GetDirectories("*", SearchOption.TopDirectoryOnly)
        Catch ex As Exception
            errorFolders.Add(String.Format("Could not process '{0}' : '{1}'", dirInf.FullName, ex.Message))
        End Try

        If Not subDirs Is Nothing Then
            For Each subDir As DirectoryInfo In subDirs
                If (subDir.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden AndAlso
                (subDir.Attributes And FileAttributes.System) <> FileAttributes.System Then
                    subfolders.Add(subDir.FullName)
                    Dim result = RecursiveScanForSubFolders(subDir)
                    subfolders.AddRange(result.Item1)
                    errorFolders.AddRange(result.Item2)
                End If
            Next
        End If
        Return Tuple.Create(subfolders, errorFolders)
    End Function

    Public Function getSubFolders() As List(Of String)
        Dim subfolders As List(Of String)
        Dim rootDir = New DirectoryInfo(FolderPath)
        ' Uses And, so both sides are evaluated. The result is an empty list when subfolders are
        ' excluded or the folder is missing, and errors from the walk are discarded here.
        If IncludeSubFolders And rootDir.Exists Then
            subfolders = RecursiveScanForSubFolders(rootDir).Item1
        Else
            subfolders = New List(Of String)
        End If
        Return subfolders
    End Function

    ''' <summary>
    ''' Returns (subfolder count, .cyz file count, error messages) for the tree. subfolderCount
    ''' counts every direct subfolder, hidden and system ones included, but only visible ones are
    ''' descended into. For example, a root holding 1 file, one visible child with 2 files and no
    ''' children, and one hidden child yields (2, 3).
    ''' </summary>
    Private Shared Function RecursiveScanFolders(ByVal dirInf As DirectoryInfo) As Tuple(Of Integer, Integer, List(Of String))
        Dim errorFolders As New List(Of String)
        Dim fileCount As Integer = 0
        Dim subfolderCount As Integer = 0
        Dim subDirs() As DirectoryInfo = Nothing
        Try
            fileCount += dirInf.GetFiles("*.cyz", SearchOption.TopDirectoryOnly).Count
            subDirs = dirInf.GetDirectories("*", SearchOption.TopDirectoryOnly)
            ' If GetFiles succeeded but GetDirectories throws, the file count so far is kept and
            ' this level reports no subfolders.
            subfolderCount = subDirs.Length
        Catch ex As Exception
            errorFolders.Add(String.Format("Could not process '{0}' : '{1}'", dirInf.FullName, ex.Message))
        End Try

        If Not subDirs Is Nothing Then
            For Each subDir As DirectoryInfo In subDirs
                If (subDir.Attributes And FileAttributes.Hidden) <> FileAttributes.Hidden AndAlso
                (subDir.Attributes And FileAttributes.System) <> FileAttributes.System Then
                    Dim result = RecursiveScanFolders(subDir)
                    subfolderCount += result.Item1
                    fileCount += result.Item2
                    errorFolders.AddRange(result.Item3)
                End If
            Next
        End If
        Return Tuple.Create(subfolderCount, fileCount, errorFolders)
    End Function

    ''' <summary>
    ''' Runs the scan on the thread pool and writes _nSubfolders and _nFiles from that thread, so
    ''' read nSubFolders and nFiles only after awaiting the task. The result holds the messages for
    ''' folders that could not be read.
    ''' </summary>
    Public Function initAsync() As Task(Of List(Of String))
        Return Task.Run(Function()
            Dim rootDir = New DirectoryInfo(FolderPath)
            Dim resList As List(Of String) = New List(Of String)
            ' When the folder does not exist, both counters keep their previous values and an
            ' empty list is returned.
            If rootDir.Exists Then
                If IncludeSubFolders Then
                    Dim res = RecursiveScanFolders(rootDir)
                    _nSubfolders = res.Item1.ToString()
                    _nFiles = res.Item2
                    resList = res.Item3
                Else
                    _nSubfolders = "NA"
                    ' This call is outside any Try, so an access error faults the returned task
                    ' instead of being added to the list.
                    _nFiles = rootDir.GetFiles("*.cyz", SearchOption.TopDirectoryOnly).Count
                End If
            End If
            Return resList
        End Function)
    End Function

    Public Property FolderPath As String
        Set(ByVal value As String)
            ' Clears the cached name so that FolderName recomputes it from the new path.
            _folderName = Nothing
            Dim dir As New DirectoryInfo(value)
            ' One trailing separator is trimmed only for non-root paths: "D:\data\" becomes
            ' "D:\data", while "D:\" is kept because trimming it would leave the drive-relative
            ' "D:".
            If dir.Parent IsNot Nothing Then
                If (value.EndsWith(Path.DirectorySeparatorChar)) Then
                    _folderPath = value.Substring(0, value.Length - 1)
                Else
                    _folderPath = value
                End If
            Else
                _folderPath = value
            End If
        End Set
        Get
            Return _folderPath
        End Get
    End Property

    Public ReadOnly Property FolderName As String
        Get
            ' Computed on demand, which also covers deserialized instances, where _folderName is
            ' Nothing.
            If String.IsNullOrEmpty(_folderName) Then
                _folderName = (New DirectoryInfo(_folderPath)).Name
            End If
            Return _folderName
        End Get
    End Property

    Public Property DisableFolder As Boolean
        Set(ByVal value As Boolean)
            _DisableFolder = value
        End Set
        Get
            Return _DisableFolder
        End Get
    End Property

    Public Property IncludeSubFolders As Boolean
        Set(ByVal value As Boolean)
            _IncludeSubFolders = value
        End Set
        Get
            Return _IncludeSubFolders
        End Get
    End Property

    Public ReadOnly Property nSubFolders As String
        Get
            Return _nSubfolders
        End Get
    End Property

    Public ReadOnly Property nFiles As Integer
        Get
            Return _nFiles
        End Get
    End Property


    ''' <summary>
    ''' Returns the normalised path, so a DBFolder appears as its path wherever it is turned into
    ''' text.
    ''' </summary>
    Public Overrides Function toString() As String
        Return Me._folderPath
    End Function
End Class
End Namespace
