''' <summary>
''' Lists the given file paths one per line in a text box and reports the remember-my-choice
''' checkbox state through RememberChoice.
''' </summary>
Public Class dlgLoadDataFiles
    Public RememberChoice As Boolean = False
    Public Sub New(files As List(Of String))
        InitializeComponent()
        Dim str As New Text.StringBuilder
        For Each file In files
            str.AppendLine(file)
        Next
        tbFileNames.Text = str.ToString
    End Sub

    Private Sub chkRememberMyChoice_CheckedChanged(sender As Object, e As EventArgs) Handles chkRememberMyChoice.CheckedChanged
        ' Follows each checkbox change, so RememberChoice stays False unless the user ticks the
        ' box.
        RememberChoice = chkRememberMyChoice.Checked
    End Sub
End Class
