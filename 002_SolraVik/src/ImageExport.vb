''' <summary>
''' Callers read export choices straight from its public checkbox fields.
''' </summary>
Public Class ImageExport
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
