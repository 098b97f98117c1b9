''' <summary>
''' A dot of the 3D scatter plot: its position and its colour.
''' </summary>
Public Structure Point3D
    Public x As Single
    Public y As Single
    Public z As Single
    Public Color As Color
End Structure
