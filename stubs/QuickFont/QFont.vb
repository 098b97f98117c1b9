' Stand-in for QuickFont's QFont and QFontBuilderConfiguration (OpenGL text; not served), written
' from its caller Plot3d's ScatterPlot3D (axis labels). It DRAWS NOTHING: the font file is not
' read and Print leaves the GL state as it is, so the 3D plot shows no axis labels.
Namespace QuickFont

    Public Class QFontBuilderConfiguration
        Public Sub New(setting As Boolean)
        End Sub
    End Class

    Public Class QFont
        Public Sub New(fontFile As String, size As Single, config As QFontBuilderConfiguration)
        End Sub

        ''' <summary>Would print the text at the current GL position; draws nothing here.</summary>
        Public Sub Print(text As String)
        End Sub

        ''' <summary>Told when the GL viewport changes; nothing to recompute here.</summary>
        Public Shared Sub InvalidateViewport()
        End Sub
    End Class

End Namespace
