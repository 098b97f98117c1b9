Imports System.Threading
Imports System.Threading.Tasks
Imports SolraVik.Data
Imports SolraVik.Data.Analysis

''' <summary>
''' Runs a batch export of data files on a worker task and shows its progress. Cancel stops the
''' export; Close ends the dialog when the export is done.
''' </summary>
Public Class dlgExportingProgress

    Private _exporter As MultipleCyzFileExporter
    Private _cancel As New CancellationTokenSource()
    Private _export As Task(Of MultipleCyzFileExporter.ExportErrorReport)

    Public Sub New(ByVal exporter As MultipleCyzFileExporter)
        InitializeComponent()
        _exporter = exporter
    End Sub

    ''' <summary>
    ''' Starts exporting the files with the given sets; the dialog follows it once shown.
    ''' </summary>
    Public Sub start(ByVal files As List(Of String), ByVal sets As SetsList)
        lblMessage.Text = String.Format("Exporting {0} file(s)...", files.Count)
        _export = Task.Run(Function() _exporter.export(_cancel.Token, files, sets))
        tmrProgress.Start()
    End Sub

    Private Sub tmrProgress_Tick(sender As Object, e As EventArgs) Handles tmrProgress.Tick
        pbExport.Value = CInt(Math.Max(0, Math.Min(1.0, _exporter.Progress)) * 100)
        If _export.IsCompleted Then
            tmrProgress.Stop()
            finished()
        End If
    End Sub

    Private Sub finished()
        pbExport.Value = 100
        If _export.IsFaulted Then
            lblMessage.Text = "Export failed."
            tbErrors.Text = _export.Exception.InnerException.Message
        ElseIf _export.Result.errors.Count > 0 Then
            lblMessage.Text = String.Format("Export finished with {0} error(s).", _export.Result.errors.Count)
            For i = 0 To _export.Result.errors.Count - 1
                tbErrors.AppendText(String.Format("{0}: {1}{2}", _export.Result.errorFiles(i), _export.Result.errors(i).Message, Environment.NewLine))
            Next
        ElseIf _cancel.IsCancellationRequested Then
            lblMessage.Text = "Export cancelled."
        Else
            lblMessage.Text = "Export finished."
        End If
        btnCancel.Text = "Close"
        btnCancel.Enabled = True
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If _export IsNot Nothing AndAlso Not _export.IsCompleted Then
            ' The exporter stops after the files it is busy with; the dialog waits for that.
            _cancel.Cancel()
            lblMessage.Text = "Cancelling..."
            btnCancel.Enabled = False
        Else
            Me.Close()
        End If
    End Sub

    Private Sub dlgExportingProgress_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Closing while exporting cancels the export instead.
        If _export IsNot Nothing AndAlso Not _export.IsCompleted Then
            e.Cancel = True
            btnCancel_Click(sender, e)
        End If
    End Sub
End Class
