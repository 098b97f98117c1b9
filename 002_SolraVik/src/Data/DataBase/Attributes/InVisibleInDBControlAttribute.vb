Namespace Data.DataBase.Attributes
    Public Class InVisibleInDBControlAttribute
        Inherits System.Attribute
        Private _invisble As Boolean
        ''' <summary>
        ''' when true the column wont appear in the dbControls
        ''' </summary>
        Public Property invisble() As Boolean
            Get
                Return Me._invisble
            End Get
            Set(ByVal StrVal As Boolean)
                Me._invisble = StrVal
            End Set
        End Property

        Public Sub New(ByVal invisble As Boolean)
            Me._invisble = invisble
        End Sub
    End Class
End Namespace
