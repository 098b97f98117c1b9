''' <summary>
''' Records which kinds of unsaved change a file has, each kind at most once, and supplies a fixed
''' message for each kind. addChange ignores a kind already recorded, isChanged is true while any
''' kind is recorded, and Reset clears them all. The shared getText maps a kind to its message and
''' returns a general text for any other value.
''' </summary>
Public Class fileChanges
    Public Enum Change
        PicturesCropped
        NotesAdded
    End Enum

    Private _changes As New List(Of Change)

    Public Sub New()

    End Sub

    Public ReadOnly Property Changes() As List(Of Change)
        Get
            Return _changes
        End Get
    End Property


    Public Sub addChange(ByVal changeType As Change)
        If Not _changes.Exists(Function(chng As Change) If(chng = changeType, True, False)) Then _changes.Add(changeType)
    End Sub

    Public Sub Reset()
        _changes.Clear()
    End Sub

    Public ReadOnly Property isChanged As Boolean
        Get
            If _changes.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Shared Function getText(ByRef forThisChangeType As Change) As String
        Select Case forThisChangeType
            Case Change.PicturesCropped
                Return "The pictures in the file were cropped."
            Case Change.NotesAdded
                Return "There were unsaved notes made in this file."
            Case Else
                Return "There is an unknown change in the file."
        End Select
    End Function
End Class
