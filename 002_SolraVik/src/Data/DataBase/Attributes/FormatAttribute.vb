Namespace Data.DataBase.Attributes
    ''' <summary>
    ''' attribute to give a float or double a formatstring on dataBase
    ''' </summary>
    Public Class FormatAttribute
        Inherits System.Attribute
        Private _Format As String
        Public Property Format() As String
            Get
                Return Me._Format
            End Get
            Set(ByVal StrVal As String)
                Me._Format = StrVal
            End Set
        End Property

        Public Sub New(ByVal format As String)
            Me._Format = format
        End Sub
    End Class
End Namespace
