Namespace Serializing

    ''' <summary>
    ''' Binary files and streams of the program's own serializable classes.
    ''' </summary>
    Public Module Serializing

        ''' <summary>
        ''' A release date stamped on a stored class, so that an older stored copy can be told from the current one.
        ''' </summary>
        <Serializable>
        Public Class VersionTrackableClass
            Public ReadOnly ReleaseDate As Date

            Public Sub New(releaseDate As Date)
                Me.ReleaseDate = releaseDate
            End Sub

            Public Function IsOlderThan(other As VersionTrackableClass) As Boolean
                Return ReleaseDate < other.ReleaseDate
            End Function

            ''' <summary>
            ''' True when this stored version is older than the current one.
            ''' </summary>
            Public Function needsUpgrade(current As VersionTrackableClass) As Boolean
                Return IsOlderThan(current)
            End Function
        End Class

        Public Sub SaveToFile(filename As String, o As Object)
            Using fs As New IO.FileStream(filename, IO.FileMode.Create)
                Call New Global.System.Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(fs, o)
            End Using
        End Sub

        Public Function loadFromFile(filename As String) As Object
            Using fs As New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
                Return New Global.System.Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(fs)
            End Using
        End Function

        Public Function loadFromFile(Of T)(filename As String) As T
            Return CType(loadFromFile(filename), T)
        End Function

        Public Function serializeToStream(o As Object) As IO.MemoryStream
            Dim ms As New IO.MemoryStream()
            Call New Global.System.Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(ms, o)
            ms.Position = 0
            Return ms
        End Function

        Public Function deserializeStream(stream As IO.Stream) As Object
            Return New Global.System.Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(stream)
        End Function

    End Module

End Namespace
