' A CYZFile copy tagged with whether it exists locally and on the server, built without reading
' the file again.
Namespace Data.DataBase

    <Serializable>
    Public Class SyncedCYZFile
        Inherits CYZFile

        Private _ExistsLocal As Boolean
        Private _ExistsOnServer As Boolean

        ''' <summary>
        ''' CStr of a Boolean yields "True" or "False".
        ''' </summary>
        Public ReadOnly Property ExistsLocal As String
            Get
                Return CStr(_ExistsLocal)
            End Get
        End Property

        Public ReadOnly Property ExistsOnServer As String
            Get
                Return CStr(_ExistsOnServer)
            End Get
        End Property

        Public Sub New(CYZFile As CYZFile, ExistsLocal As Boolean, ExistsOnServer As Boolean)
            MyBase.New(CYZFile)
            Me._ExistsLocal = ExistsLocal
            Me._ExistsOnServer = ExistsOnServer
        End Sub

    End Class

End Namespace
