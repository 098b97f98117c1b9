Imports System.IO

Namespace Data.DataBase

    ''' <summary>
    ''' This class <c>_FileManager</c> manages the files in the directory specified by the constructor.
    ''' To gain access to the files call its property <c>Files</c>. This returns a list of File objects
    ''' for all files with the given extension in the directory.
    ''' </summary>
    <Serializable>
    Public Class FileManager

        ''' <summary>
        ''' Paths in _fileList are stored relative to _dir. They are made by cutting _dir's length
        ''' off each full name, so _dir must match the prefix that GetFiles returns.
        ''' </summary>
        Private _dir As String
        Private _fileList As New List(Of File)
        Private _ext As String

        ''' <summary>
        ''' Constructor of the <c>_FileManager</c> class.
        ''' </summary>
        ''' <param name="dir">Directory to be managed. May not be <c>Nothing</c></param>
        ''' <param name="ext">File extension, 'cyz' for .cyz files. Without a '.'. Pass "" for all files. Try not to use "*"</param>
        Public Sub New(dir As String, ext As String)
            Me._dir = dir
            Me._ext = ext
            ' An empty extension becomes "*", so the search pattern in load() is "*.*".
            If (ext = "") Then
                Me._ext = "*"
            End If
            load()
        End Sub

        ''' <summary>
        ''' Loads the <c>_fileList</c> property.
        ''' </summary>
        Public Sub load()
            If Object.Equals(Nothing, _fileList) Then
                _fileList = New List(Of File)
            End If

            Dim di As New DirectoryInfo(Me._dir)
            Dim fiList As New List(Of FileInfo)
            fiList.AddRange(di.GetFiles("*." & Me._ext, SearchOption.AllDirectories))
            Dim fiList2 = New List(Of FileInfo)
            ' fiList2 is a fixed copy that drives the inner loop while fiList shrinks. After the
            ' loop, fiList holds only files that still need an entry.
            fiList2.AddRange(fiList)

            Dim internalFiles As New List(Of File)
            ' The loop walks a copy because entries are removed from _fileList inside it.
            internalFiles.AddRange(Me._fileList.ToArray())

            For Each f As File In internalFiles
                Dim bfound As Boolean = False
                For Each Fi As FileInfo In fiList2
                    Dim s As String = Fi.FullName

                    s = s.Substring(Me._dir.Length)

                    If f.FilePath = s Then
                        bfound = True

                        'Files are not equal
                        If (Math.Abs(DateDiff(DateInterval.Second, f.LastWriteTime, Fi.LastWriteTime)) > 5) Then
                            ' A gap of more than 5 seconds counts as a change. The old entry is
                            ' dropped and the file stays in fiList, so it is re-added below with
                            ' fresh details. For example, a gap of 3 seconds is left as unchanged.
                            _fileList.Remove(f)
                        Else
                            fiList.Remove(Fi)
                        End If

                        Exit For
                    End If
                Next

                If (Not bfound) Then
                    _fileList.Remove(f)
                End If
            Next

            For fl As Integer = 0 To fiList.Count - 1
                Dim s As String = fiList(fl).FullName

                s = s.Substring(Me._dir.Length)

                If Path.GetExtension(s).ToLower() = ".cyz" Then
                    Try
                        ' Building a CYZFile reads the file. A file that can't be read, such as one
                        ' partly written, is left out of the list, so the next load tries it again.
                        _fileList.Add(New CYZFile(s, Me._dir, fiList(fl).LastWriteTime, CInt(fiList(fl).Length)))
                    Catch ex As Exception
                    End Try
                Else
                    _fileList.Add(New File(s, Me._dir, fiList(fl).LastWriteTime, CInt(fiList(fl).Length)))
                End If
            Next fl
        End Sub

        ''' <summary>
        ''' Getter for the list with objects in the directory(to determine the amount files in the directory).
        ''' DO NOT USE FOR SOMETHING ELSE
        ''' </summary>
        Public ReadOnly Property Files As List(Of File)
            Get
                Return _fileList
            End Get
        End Property

        ''' <summary>
        ''' Get the index of specified filename given the current state of the directory.
        ''' Returns -1 if not found.
        ''' </summary>
        Public Function indexof(filename As String) As Integer
            For x As Integer = 0 To _fileList.Count - 1
                ' Only the file name is compared, with case. If subfolders hold equal names, the
                ' first one wins.
                If System.IO.Path.GetFileName(_fileList(x).FilePath).Equals(filename) Then
                    Return x
                End If
            Next
            Return -1
        End Function


    End Class

End Namespace
