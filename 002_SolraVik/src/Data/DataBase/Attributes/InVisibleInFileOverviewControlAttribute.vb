Namespace Data.DataBase.Attributes
    ''' <summary>
    ''' The flag is given to the constructor and can be changed later through the property. No
    ''' AttributeUsage is declared, so the language defaults apply: any target, once per element,
    ''' inherited.
    ''' </summary>
    Public Class InVisibleInFileOverviewControlAttribute
        Inherits System.Attribute
        Private _invisible As Boolean
        ''' <summary>
        ''' when true the column wont appear in the fileoverviewList
        ''' </summary>
        Public Property invisible() As Boolean
            Get
                Return Me._invisible
            End Get
            Set(ByVal StrVal As Boolean)
                Me._invisible = StrVal
            End Set
        End Property

        Public Sub New(ByVal invisible As Boolean)
            Me._invisible = invisible
        End Sub
    End Class
End Namespace
