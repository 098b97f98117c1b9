Imports SolraVik.Data

''' <summary>
''' The database pane's interactive export: the selected files are opened one by one in the main
''' window, so their sets can be checked on each file before it is exported with them.
''' </summary>
Public Class InterActiveExporter
    Private ReadOnly _exporter As QueuedDataExporter
    Private ReadOnly _files As List(Of String)
    Private ReadOnly _wsc As WorkspaceController
    Private ReadOnly _owner As MainWindow
    Private _current As Integer = -1

    Public Event FileCompleted(filename As String, errMsg As String)

    Public Sub New(exporter As QueuedDataExporter, files As List(Of String), wsc As WorkspaceController, owner As MainWindow)
        _exporter = exporter
        _files = files
        _wsc = wsc
        _owner = owner
        AddHandler _exporter.FileCompleted, Sub(f, err) RaiseEvent FileCompleted(f, err)
    End Sub

    Public ReadOnly Property Files As List(Of String)
        Get
            Return _files
        End Get
    End Property

    ''' <summary>
    ''' Index in Files of the file opened last (-1 before the first).
    ''' </summary>
    Public ReadOnly Property CurrentIndex As Integer
        Get
            Return _current
        End Get
    End Property

    Public ReadOnly Property HasNext As Boolean
        Get
            Return _current < _files.Count - 1
        End Get
    End Property

    ''' <summary>
    ''' Opens the next file in the main window.
    ''' </summary>
    Public Sub OpenNext()
        _current += 1
        _owner.openFile(_files(_current))
    End Sub

    ''' <summary>
    ''' Queues the export of the opened file with its sets as they are now. False while that file
    ''' is not the loaded, active one.
    ''' </summary>
    Public Function ExportCurrent() As Boolean
        If _current < 0 Then Return False
        Dim wf = _wsc.getActiveWorkFile()
        If wf Is Nothing OrElse wf.FileName <> _files(_current) Then Return False
        _exporter.Export(wf.Datafile, wf.Sets)
        Return True
    End Function

    ''' <summary>
    ''' Ends the export: exports still running are cancelled (the exporter then finishes itself).
    ''' </summary>
    Public Sub Finish()
        If _exporter.NumberOfFilesQueued > 0 Then
            _exporter.Cancel()
        Else
            _exporter.FinishExport()
        End If
    End Sub
End Class
