Imports System.Threading
Imports System.Threading.Tasks
Imports SolraVik.Data.SegmentedData
Imports SolraVik.Data.Analysis
Imports SolraVik.Data




Namespace Data

''' <summary>
''' Exports several solravik files at the same time (parallel)
''' </summary>
Public Class QueuedDataExporter
    ''' <summary>
    ''' Logger shared by all instances of this exporter.
    ''' </summary>
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private ReadOnly _meansExporter As CSV_Writer
    Private ReadOnly _exportScheduler As TaskScheduler
    ''' <summary>
    ''' Counts files scheduled but not yet finished: Export increments it on the caller's thread,
    ''' and each task decrements it when its file completes, whether or not it succeeded, so it
    ''' returns to zero once every queued file is done.
    ''' </summary>
    Private _numberOfFilesQueued As Integer
    ''' <summary>
    ''' Only ever grows; it counts files finished with or without an error.
    ''' </summary>
    Private _numberOfFilesCompleted As Integer
    Private _cancellation As CancellationTokenSource
    Private _isFinished As Boolean
    Private ReadOnly _finishLock As New Object()
    Private ReadOnly _exportSettings As MeasurementSettings.ExportSettings
    Private ReadOnly _maxPar As Integer = 0

    Public Sub New(exportSettings As MeasurementSettings.ExportSettings, maxPar As Integer)
        _log.DebugFormat("New(..., maxPar={0}", maxPar)
        _exportSettings = exportSettings
        ' A maxPar of zero means one concurrent export per processor, so on an 8-core machine with
        ' maxPar=0 up to 8 export tasks run at once.
        _maxPar = If(maxPar = 0, Environment.ProcessorCount, maxPar)
        ' Tasks queued to the concurrent side of the pair run on the default thread pool, but at
        ' most _maxPar run at the same time; the others wait in the scheduler's queue.
        _exportScheduler = New ConcurrentExclusiveSchedulerPair(TaskScheduler.Default, _maxPar).ConcurrentScheduler

        ' All exports share this one mean-values CSV writer, and it stays open until FinishExport
        ' closes it.
        _meansExporter = DataExporter.CreateMeanValuesPersetCsvExporter(_exportSettings)
        _cancellation = New CancellationTokenSource()
    End Sub

    Public ReadOnly Property NumberOfFilesQueued As Integer
        Get
            Return _numberOfFilesQueued
        End Get
    End Property

    Public ReadOnly Property NumberOfFilesCompleted As Integer
        Get
            Return _numberOfFilesCompleted
        End Get
    End Property

    Public Sub Cancel()
        _log.Debug("Cancel()")
        ' This only signals the shared token. Running exports see it through the token passed to
        ' DataExporter.export, and a task that finishes after cancellation may call FinishExport.
        _cancellation.Cancel()
    End Sub


    Public Sub FinishExport()
        ' The lock and the _isFinished flag make repeated calls do nothing, so a call from a task
        ' and a call from the owner close the writer and dispose the token source only once.
        SyncLock _finishLock
            If _isFinished Then
                Return
            End If
            If _meansExporter IsNot Nothing Then
                _meansExporter.Close()
            End If
            _cancellation.Dispose()
            _isFinished = True
        End SyncLock
    End Sub

    Public Sub Export(dfw As DataFileWrapper, sets As SetsList)

        _log.DebugFormat("Export( dfw={0}, sets.Count={1})", dfw.rawDataFile.path, sets.Count())

        ' Counted before scheduling, so NumberOfFilesQueued already includes this file while its
        ' task waits for a free slot.
        Threading.Interlocked.Increment(_numberOfFilesQueued)

        ' CancellationToken.None lets the task start even after Cancel; cancellation is left to
        ' DataExporter.export, and the task still reports FileCompleted afterwards.
        Task.Factory.StartNew(Sub()
                                  RaiseEvent FileStarted(dfw.rawDataFile.path)
                                  Try
                                      Dim data_exporter As DataExporter = New DataExporter(dfw, _exportSettings)
                                      data_exporter.export(_meansExporter, _cancellation.Token, dfw.rawDataFile.path, dfw, sets)
                                      Threading.Interlocked.Increment(_numberOfFilesCompleted)
                                      Threading.Interlocked.Decrement(_numberOfFilesQueued)
                                      ' A Nothing errMsg means success; after Cancel the file is
                                      ' reported with the text Cancelled instead.
                                      RaiseEvent FileCompleted(dfw.rawDataFile.path, If(_cancellation.IsCancellationRequested, "Cancelled", Nothing))
                                  Catch ex As Exception
                                      _log.Error("Error in Queued Export", ex)
                                      Threading.Interlocked.Increment(_numberOfFilesCompleted)
                                      Threading.Interlocked.Decrement(_numberOfFilesQueued)
                                      RaiseEvent FileCompleted(dfw.rawDataFile.path, ex.Message)
                                  End Try
                                  ' A task closes the export itself only after a cancellation and
                                  ' once no file is still queued; otherwise the owner must call
                                  ' FinishExport.
                                  If _cancellation.IsCancellationRequested AndAlso _numberOfFilesQueued = 0 Then
                                      FinishExport()
                                  End If
                              End Sub, CancellationToken.None, TaskCreationOptions.None, _exportScheduler)
    End Sub

    Public Event FileCompleted(filename As String, errMsg As String)
    Public Event FileStarted(filename As String)

End Class

End Namespace
