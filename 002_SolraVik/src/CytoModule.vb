' Records whether a module is present, set once through the constructor and exposed read-only;
' defaults to not present.
Imports SolraVik.CytoSettings

Public MustInherit Class CytoModule
    Private _isPresent As Boolean = False
    Sub New()
        'Using normal initialiser
    End Sub
    Sub New(IsPresent As Boolean)
        _isPresent = IsPresent
    End Sub
    Public ReadOnly Property IsPresent() As Boolean
        Get
            Return _isPresent
        End Get
    End Property
End Class
