' Exports a list of data files concurrently, one DataExporter per file, all writing through a
' single shared per-set mean-values CSV exporter that is disposed after every file finishes. Each
' exporter's Progress event bumps a shared counter, which the Progress property turns into a
' fraction. Failures never stop the run; each is logged and added to the returned report with its
' file.
Imports System.Reflection
Imports System.Threading
Imports SolraVik.Data.Analysis
Imports SolraVik.MeasurementSettings
Imports log4net

Namespace Data
 Public Class MultipleCyzFileExporter
  Private Shared _log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
  Private _exportSettings As ExportSettings
  Private nFilesInQue As Integer = 0
  Private completedTasksCounter As Integer = 0
  Private _maxPar As Integer = 0
  Public Sub New(exportSettings As ExportSettings, maxPar As Integer)
   _exportSettings = exportSettings
   _maxPar = maxPar
  End Sub

  Public Function export(cancelToken As CancellationToken, SelectedFiles As List(Of String), Sets As SetsList) As ExportErrorReport
   Interlocked.Exchange(completedTasksCounter, 0)
   nFilesInQue = SelectedFiles.Count
   Dim errReport = New ExportErrorReport()

   If nFilesInQue = 0 Then
    Return errReport
   End If

   Dim parallelOptions As New ParallelOptions()
   ' With maxPar at zero or below, the library default of -1 stays, so multiThreaded is false even
   ' for many files.
   If _maxPar > 0 Then
    parallelOptions.MaxDegreeOfParallelism = _maxPar
   End If
   Dim multiThreaded = (nFilesInQue > 1) AndAlso (parallelOptions.MaxDegreeOfParallelism > 1)
   Using dataWriter = DataExporter.CreateMeanValuesPersetCsvExporter(_exportSettings)
    Parallel.ForEach(SelectedFiles, parallelOptions, _
                 Sub(file)
                  Try
                   ' Files reached after cancellation are skipped and do not appear in the report.
                   If Not cancelToken.IsCancellationRequested Then
                    Dim dataFileWrapper = New DataFileWrapper(file, multiThreaded)
                    Dim dataExporter = New DataExporter(dataFileWrapper, _exportSettings)
                    AddHandler dataExporter.Progress, Sub() Interlocked.Increment(completedTasksCounter)
                    dataExporter.export(dataWriter, cancelToken, file, dataFileWrapper, Sets)
                   End If
                  Catch e As Exception
                   _log.Error("Error in export!", e)
                   ' The report's lists are shared by all worker threads, so additions are
                   ' serialized on the report.
                   SyncLock errReport
                    errReport.errors.Add(e)
                    errReport.errorFiles.Add(file)
                   End SyncLock
                  End Try
                 End Sub)
   End Using
   ' Forces Progress to exactly 1.0 when done, e.g. 3 files give 300/300.
   completedTasksCounter = nFilesInQue * 100
   Return errReport
  End Function

  Public ReadOnly Property Progress() As Double
   Get
    If _exportSettings.nTasks = 0 Then
     Return 1.0
    End If
    If nFilesInQue = 0 Then
     Return 0.0
    End If
    ' Each file counts as 100 units, so 4 files with 200 increments give 0.5.
    Return CDbl(completedTasksCounter) / CDbl(nFilesInQue * 100)
   End Get
  End Property

  <Serializable()> _
  Public Class ExportErrorReport
   Public errors As List(Of Exception) = New List(Of Exception)()
   Public errorFiles As List(Of String) = New List(Of String)()
  End Class
 End Class
End Namespace
