Imports System.IO
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Namespace Serializing
Public Class SerializeObject

    ''' <summary>
    ''' Each instance has one worker for each direction. The constructor that is called decides
    ''' which worker runs, and that worker starts at once.
    ''' </summary>
    Private WithEvents save_worker As New BackgroundWorker
    Private WithEvents load_worker As New BackgroundWorker
    Private _data
    Private _progress As Integer = 0
    Private _filename As String
    Private _refresh_ms As Integer
   

    Private MS As FileStream
    Private MS2 As MemoryStream

    Public Event ProgressChangedEvent()
    Public Event FinishedEvent()

    Sub New(ByVal data As Object, ByVal filename As String)

        _data = data
        _filename = filename
        save()

    End Sub

    ''' <summary>
    ''' Starts reading straight away on a background thread. The deserialized object lands in _data
    ''' only once the worker has finished.
    ''' </summary>
    Sub New(ByVal filename As String)

        _filename = filename
        load()

    End Sub

    Private Sub load()
        load_worker.RunWorkerAsync()
    End Sub

    Private Sub save()

        save_worker.WorkerReportsProgress = True
        save_worker.WorkerSupportsCancellation = True
        save_worker.RunWorkerAsync()

    End Sub

    Private Sub report(ByVal sender As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles save_worker.ProgressChanged, load_worker.ProgressChanged

        ' Reports lower than the last accepted one are dropped, so Progress never goes backwards;
        ' an equal value still raises the event.
        If (_progress <= e.ProgressPercentage) Then
            _progress = e.ProgressPercentage
            RaiseEvent ProgressChangedEvent()
        End If

    End Sub

    Private Sub load_worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles load_worker.DoWork
        Dim FMT = New BinaryFormatter
        MS = New FileStream(_filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        Try
            _data = FMT.Deserialize(MS)
        Finally
            ' Closing in Finally releases the file even when Deserialize throws.
            MS.Close()
        End Try
    End Sub

    Private Sub save_worker_DoWork(ByVal sender As BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles save_worker.DoWork

        Dim FMT = New BinaryFormatter

        ' An existing file is removed before anything is written.
        If My.Computer.FileSystem.FileExists(_filename) Then
            My.Computer.FileSystem.DeleteFile(_filename)
        Else
            ' For a new path, creating and then deleting a directory of that name leaves any
            ' missing parent folders behind, so the FileStream below can create the file; any
            ' error here is ignored.
            Try
                My.Computer.FileSystem.CreateDirectory(_filename)
                My.Computer.FileSystem.DeleteDirectory(_filename, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
            Catch ex As Exception

            End Try

        End If

        MS = New FileStream(_filename, FileMode.Create)
        MS2 = New MemoryStream()
        Try
            FMT.Serialize(MS, _data)
            ' A single report of 100 is made, and only after the whole object graph has been
            ' written.
            sender.ReportProgress(100)
        Finally
            MS.Close()
        End Try
        ' Cancellation is checked only after writing ends, so a cancelled save deletes the
        ' finished file and marks the run as cancelled.
        If (sender.CancellationPending) Then
            My.Computer.FileSystem.DeleteFile(_filename)
            e.Cancel = True
        End If
    End Sub

    Public Sub Cancel()
        If (save_worker.IsBusy) Then save_worker.CancelAsync()
        If (load_worker.IsBusy) Then load_worker.CancelAsync()
    End Sub

    ''' <summary>
    ''' Last accepted percentage; it is 0 until the first report.
    ''' </summary>
    ReadOnly Property Progress As Integer
        Get
            Return _progress
        End Get
    End Property

End Class
End Namespace
