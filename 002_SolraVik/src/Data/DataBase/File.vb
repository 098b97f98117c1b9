' Holds a file's relative path, root directory, last write time and size as values set once in a
' constructor and exposed read-only.
Namespace Data.DataBase

    ''' <summary>
    ''' Class that stores a file and has some information on it.
    ''' </summary>
    <Serializable>
    Public Class File

        Protected _filePath As String
        Protected _rootDir As String
        Protected _lastWriteTime As Date
        ''' <summary>
        ''' Size in bytes is an Integer, so it cannot hold lengths above Integer.MaxValue.
        ''' </summary>
        Protected _size As Integer

        Public Sub New(file As String, rootDir As String, lastWriteTime As Date, size As Integer)
            Me._rootDir = rootDir
            Me._filePath = file
            Me._lastWriteTime = lastWriteTime
            Me._size = size
        End Sub

        ''' <summary>
        ''' Copies a CYZFile's values; the size goes through its String property and back through
        ''' CInt.
        ''' </summary>
        Public Sub New(f As CYZFile)
            Me._rootDir = f.RootDir
            Me._filePath = f.FilePath
            Me._lastWriteTime = f.LastWriteTime
            Me._size = CInt(f.Size)
        End Sub

        ''' <summary>
        ''' Gives the size as text, so 2048 becomes "2048".
        ''' </summary>
        Public ReadOnly Property Size As String
            Get
                Return CStr(_size)
            End Get
        End Property

        Public ReadOnly Property FilePath As String
            Get
                Return _filePath
            End Get
        End Property

        Public ReadOnly Property RootDir As String
            Get
                Return _rootDir
            End Get
        End Property

        Public ReadOnly Property LastWriteTime As Date
            Get
                Return _lastWriteTime
            End Get
        End Property

    End Class

End Namespace
