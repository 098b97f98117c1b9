''' <summary>
''' One bar pair in the statistics chart. The chart binds Label, Count and FlRed by name, so
''' renaming these properties breaks it.
''' </summary>
Public Class SetBarDataInfo
    Sub New(lbl As String, cnt As Integer, flrd As Double)
        Label = lbl
        Count = cnt
        FlRed = flrd
    End Sub

    ' Name of the set
    Public Property Label As String

    ' Amount of particles for the set 
    Public Property Count As Integer

    ' Total FlRed for the particles in the set
    Public Property FlRed As Double
End Class
