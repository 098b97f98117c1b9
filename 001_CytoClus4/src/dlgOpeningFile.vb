''' <summary>
''' Shown while a data file opens, with a running progress bar.
''' </summary>
Public Class dlgOpeningFile
End Class
