Imports System.Windows

''' <summary>
''' Drives an InterActiveExporter: lists the files with their state, opens the next one, exports
''' the opened one.
''' </summary>
Public Class dlgInteractiveExport
    Private WithEvents _exporter As InterActiveExporter

    Public Sub New(exporter As InterActiveExporter)
        InitializeComponent()
        _exporter = exporter
        For Each f In exporter.Files
            lstFiles.Items.Add(IO.Path.GetFileName(f))
        Next
        btnExport.IsEnabled = False
    End Sub

    Private Sub SetStatus(index As Integer, status As String)
        If index < 0 Then Return
        lstFiles.Items(index) = IO.Path.GetFileName(_exporter.Files(index)) & " - " & status
        lstFiles.SelectedIndex = index
    End Sub

    Private Sub btnNext_Click(sender As Object, e As RoutedEventArgs) Handles btnNext.Click
        _exporter.OpenNext()
        SetStatus(_exporter.CurrentIndex, "opened")
        btnNext.IsEnabled = _exporter.HasNext
        btnExport.IsEnabled = True
    End Sub

    Private Sub btnExport_Click(sender As Object, e As RoutedEventArgs) Handles btnExport.Click
        If _exporter.ExportCurrent() Then
            SetStatus(_exporter.CurrentIndex, "exporting")
            btnExport.IsEnabled = False
        Else
            MessageBox.Show("The file has not finished loading yet, or its tab is not the active one.", "Interactive export")
        End If
    End Sub

    Private Sub exporter_FileCompleted(filename As String, errMsg As String) Handles _exporter.FileCompleted
        Dispatcher.BeginInvoke(Sub() SetStatus(_exporter.Files.IndexOf(filename), If(errMsg, "exported")))
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub dlg_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        _exporter.Finish()
    End Sub
End Class
