' Replaces characters that are invalid in file names, and opens a named file with its
' shell-associated program, found beside the ClickOnce data or the running assembly.
Imports System.IO
Imports System.Deployment.Application

Public Module UFile
    Private _illegalChars As Char() = Path.GetInvalidFileNameChars()

    Public Function LegalizeName(ByVal name As String, ByVal replace As Char) As String
        ' Each invalid character becomes one replacement, e.g. "a::b" with '_' gives "a__b".
        Return String.Join(replace, name.Split(_illegalChars))
    End Function

    'Creates new process to display pdf
    Public Sub DisplayDataPdf(ByVal pdfName As String)
        Dim pdfPath As String = ""

        If ApplicationDeployment.IsNetworkDeployed Then
            pdfPath = Path.Combine(ApplicationDeployment.CurrentDeployment.DataDirectory, pdfName)
        Else
            pdfPath = Path.Combine(Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath), pdfName)
        End If

        System.Diagnostics.Process.Start(pdfPath)
    End Sub
End Module
