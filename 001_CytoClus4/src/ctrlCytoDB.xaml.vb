' Shows the data files found under a set of source folders in an Xceed DataGrid, backed by a
' DataTable that is cached to disk between runs. Initialize loads the cached table, binds it to
' the grid and loads the source-folder settings. It then prunes rows whose files are gone or lie
' outside those folders, hands the folder list to the _fileDBs scanner, and restores the saved
' column layout, column menu and search box, in that order. The scanner's add, update, error and
' delete events are posted to the UI dispatcher and merged into the table, with _tableIdx mapping
' each full file path to its row's _ID. Each of those handlers also sets _busyLabel, which a
' background loop turns into a temporary busy label, and the search box text is parsed into
' queries that the grid view's filter applies row by row.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports SolraVik
Imports SolraVik.Data
Imports SolraVik.Data.DataBase
Imports SolraVik.GUI
Imports Xceed.Wpf.DataGrid

Public Class ctrlCytoDB
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Scanner whose NewEntriesAdded, NewEntryUpdated, NewEntryError, NewEntryDeleted and
    ''' SourceFoldersChanged events feed this control through the Handles clauses below; it also
    ''' owns the remote client exposed in the RemoteConnection region.
    ''' </summary>
    Private WithEvents _fileDBs As New DataBaseAll
    ''' <summary>
    ''' Raised with the combined folder path and file name when a row is double-clicked or Enter is
    ''' pressed on it.
    ''' </summary>
    Public Event fileDoubleClicked(filePath As String)
    Public Event exportFilesClicked()
    Public Event DbViewSelectFolders()

    ''' <summary>
    ''' Because the field is WithEvents, assigning a freshly loaded DBFolders to it moves the
    ''' sourceFoldersChange handler to the new object, so reloading in sourceFoldersChange_handle
    ''' keeps the refresh wiring.
    ''' </summary>
    Private WithEvents _sourceFolders As DBFolders
    Private _dataBaseViewSettings As DatabaseViewSettings
    Private _columnSettingsPath As String
    Private _dbtablefile As String
    Private _sourcefoldersSettingsPath As String
    ''' <summary>
    ''' Set by each table-changing step; starting in the signalled state makes the busy label appear
    ''' as soon as busyLabelAnimator starts.
    ''' </summary>
    Private _busyLabel As New System.Threading.ManualResetEvent(True)
    Private _cytoDatatable As DataTable
    'The fastest way to reference to a row in a datatable is to use an index to the row, however, the rows are unsorted in the database 
    Private _tableIdx As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Captured in the constructor, so it is the dispatcher of the thread that created the control;
    ''' scanner events are posted to it before the bound table is touched.
    ''' </summary>
    Private ReadOnly _dispatcher As Windows.Threading.Dispatcher
    ''' <summary>
    ''' Next _ID to hand out. InitFileDataTable lifts it above the highest cached _ID, and each new
    ''' row takes it and increments it, because the _ID primary key rejects duplicates.
    ''' </summary>
    Private columnidcntr As Integer

    ''' <summary>
    ''' Paths currently open elsewhere, set by setOpenedFiles and compared by setOpenedAttribute to
    ''' fill the Opened column.
    ''' </summary>
    Private _openedFiles As New List(Of String)

#Region "Initialization"

    Public Sub New()
        InitializeComponent()
        _dispatcher = Threading.Dispatcher.CurrentDispatcher
    End Sub

    Public ReadOnly Property CytoDatatable() As DataTable
        Get
            Return _cytoDatatable
        End Get
    End Property

    ''' <summary>
    ''' Loads the cached table or builds an empty one, then binds it to the grid. A cached table is
    ''' kept only when its version needs no upgrade and it contains every file column that cyzDB
    ''' reports; otherwise a new table with _ID, Opened and _ERROR plus those file columns is
    ''' created and the scanner refills it.
    ''' </summary>
    Private Sub InitFileDataTable()
        If My.Computer.FileSystem.FileExists(_dbtablefile) Then
            Try
                Dim tmp As CytoDatatableFile = Serializing.Serializing.loadFromFile(_dbtablefile)
                If Not tmp.version.needsUpgrade(CytoDB.CURRENT_VERSION) Then 'if database needs upgrade, just let it create a new one.
                    _cytoDatatable = tmp.cytoDatatable
                End If

                'find highest ID to prevent duplicate IDs
                For Each tempDataRow As DataRow In _cytoDatatable.Rows
                    ' Ends at the highest _ID plus one whatever the row order: cached IDs 0, 7, 3
                    ' move the counter 0 to 1 to 8 and leave it at 8, so the next new row gets 8.
                    If tempDataRow("_ID") >= columnidcntr Then columnidcntr = tempDataRow("_ID") + 1
                Next
            Catch ex As Exception
                _log.Error("Loading datatable error: " & ex.Message)
            End Try
        End If

        ' One missing file column discards the whole cache, since NewUpdateRow later writes
        ' scanner columns into rows by name; extra cached columns do not trigger a rebuild.
        If _cytoDatatable IsNot Nothing Then
            ' GetAllFileColumns returns a tuple used in several places: Item1 the file columns,
            ' Item2 each column title's category for the column menu, Item3 each title's format
            ' string.
            For Each col As DataColumn In cyzDB.GetAllFileColumns(cyzDB.modeEnum.cytoFileMode).Item1.ToArray
                If _cytoDatatable.Columns.Contains(col.ColumnName) = False Then
                    _cytoDatatable = Nothing 'create new datatable cause database is obsolete
                    Exit For
                End If
            Next
        End If

        If _cytoDatatable Is Nothing Then
            _cytoDatatable = New DataTable("CyzFiles")
            Dim ID As New DataColumn()
            ' _ID, Opened and _ERROR are marked read-only; setOpenedAttribute and
            ' EntryErrorHandler_Impl lift ReadOnly on Opened and _ERROR only for the moment they
            ' write.
            ID.ReadOnly = True
            ID.ColumnName = "_ID"
            ID.DataType = Type.GetType("System.Int32")

            Dim Opened As New DataColumn()
            Opened.ReadOnly = True
            Opened.ColumnName = "Opened"
            Opened.DataType = Type.GetType("System.Boolean")

            Dim ERROR_ As New DataColumn()
            ERROR_.ReadOnly = True
            ERROR_.ColumnName = "_ERROR"
            ERROR_.DataType = Type.GetType("System.String")

            _cytoDatatable.Columns.Add(ID)
            _cytoDatatable.Columns.Add(Opened)
            _cytoDatatable.Columns.Add(ERROR_)
            _cytoDatatable.Columns.AddRange(cyzDB.GetAllFileColumns(cyzDB.modeEnum.cytoFileMode).Item1.ToArray)
            ' The primary key is what lets TryGetFileRow use Rows.Find(_ID); adding a row whose
            ' _ID is already present throws a ConstraintException.
            _cytoDatatable.PrimaryKey = {ID}
        End If

        ' A cached table arrives without an index, so it is rebuilt here for both the cached and
        ' the new table.
        InitializeDataTableIdx()

        ' The grid is bound through a DataGridCollectionView over the table's DefaultView;
        ' loadLayout later casts ItemsSource back to this type and replaces the initial Folder
        ' grouping with the saved one, so this must run first.
        Dim dgcv = New DataGridCollectionView(CytoDatatable.DefaultView)
        CytoDBGrid.ItemsSource = dgcv
        dgcv.GroupDescriptions.Add(New DataGridGroupDescription("Folder"))

        Dim formatDic = cyzDB.GetAllFileColumns(cyzDB.modeEnum.cytoFileMode).Item3

        For Each tb As ColumnBase In CytoDBGrid.Columns
            ' The stored format is wrapped as a composite format: a format 0.00 becomes
            ' "{0:0.00}", so a value 3.14159 shows as 3.14.
            If formatDic.ContainsKey(tb.Title) Then tb.CellContentStringFormat = "{0:" & formatDic(tb.Title) & "}"
            tb.ReadOnly = True
        Next

        ' Hidden for the first view; loadLayout then applies the saved visibility to every column.
        CytoDBGrid.Columns("_ID").Visible = False
        CytoDBGrid.Columns("_ERROR").Visible = False
    End Sub

    ' rebuild the index that references to the rows in the datatable
    Private Sub InitializeDataTableIdx()
        _tableIdx = New Dictionary(Of String, Integer)

        For tableIdx As Integer = 0 To _cytoDatatable.Rows.Count - 1
            Dim r As DataRow = _cytoDatatable.Rows(tableIdx)
            _tableIdx(IO.Path.Combine(r("Folder path").ToString(), r("File name").ToString())) = r("_ID")
        Next
    End Sub

    ''' <summary>
    ''' Both AddRow overloads add the row and record its path and _ID together, so a row added
    ''' through them is found by TryGetFileRow at once.
    ''' </summary>
    Private Sub AddRow(ByVal r As DataRow)
        Dim path As String = IO.Path.Combine(r("Folder path").ToString(), r("File name").ToString())
        AddRow(path, r)
    End Sub

    ''' <summary>
    ''' Called directly by the error handler, whose new row has no folder path or file name to build
    ''' the key from.
    ''' </summary>
    Private Sub AddRow(ByVal path As String, ByVal r As DataRow)
        _cytoDatatable.Rows.Add(r)
        _tableIdx(path) = r("_ID")
    End Sub

    ''' <summary>
    ''' The key is read while the row is still in the table, then the index entry and the row are
    ''' removed.
    ''' </summary>
    Private Sub RemoveRow(ByVal r As DataRow)
        Dim path As String = IO.Path.Combine(r("Folder path").ToString(), r("File name").ToString())
        _tableIdx.Remove(path)
        _cytoDatatable.Rows.Remove(r)
    End Sub

    ''' <summary>
    ''' Invoke runs the block synchronously on the control's dispatcher. updateDatatable is an Async
    ''' Sub, so this returns once it reaches its first Await, before pruning has finished. An empty
    ''' folder list shows lblNoFiles and prunes every row.
    ''' </summary>
    Public Sub CleanUpdateAllDb(ByVal sourcefolders As List(Of String))
        Dispatcher.Invoke(
        Sub()
            _log.DebugFormat("CleanUpdateAllDb(sourcefolders.Count={0})", sourcefolders.Count)
            If sourcefolders.Count > 0 Then
                lblNoFiles.Visibility = Windows.Visibility.Collapsed
            Else
                lblNoFiles.Visibility = Windows.Visibility.Visible
            End If
            updateDatatable(sourcefolders, _cytoDatatable)
        End Sub)
    End Sub


    ''' <summary>
    ''' Returns Nothing when either key field is missing or DBNull, as for a row created by the
    ''' error handler.
    ''' </summary>
    Private Function TryGetFileRow(ByVal row As DataRow) As DataRow
        Dim fn = row("File name")
        Dim fp = row("Folder path")
        If fn IsNot Nothing AndAlso Not IsDBNull(fn) AndAlso fp IsNot Nothing AndAlso Not IsDBNull(fp) Then
            Dim file As String = IO.Path.Combine(fp.ToString(), fn.ToString())
            Return TryGetFileRow(file)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Rows.Find can still return Nothing when no row in the table holds the indexed _ID.
    ''' </summary>
    Private Function TryGetFileRow(ByVal file As String) As DataRow
        Dim rowId As Integer = -1
        If _tableIdx.TryGetValue(file, rowId) Then '_tableIdx has been created by _fileDBs.updateDatatable, we are lucky, the row index equals the idd!
            Return _cytoDatatable.Rows.Find(rowId)

        End If

        Return Nothing 'No file row for the selecte file
    End Function

    'set background task to call busy animation
    Private Sub busyLabelAnimator()
        Task.Run(Sub()
                     Do
                         _busyLabel.WaitOne()
                         _busyLabel.Reset()
                         Dispatcher.BeginInvoke(
                             Sub()
                                 lblDBBusy.Visibility = Visibility.Visible
                             End Sub)
                         System.Threading.Thread.Sleep(5000)
                         Do While _busyLabel.WaitOne(0)
                             _busyLabel.Reset()
                             System.Threading.Thread.Sleep(5000)
                         Loop
                         Dispatcher.BeginInvoke(
                             Sub()
                                 lblDBBusy.Visibility = Visibility.Hidden
                             End Sub)
                     Loop
                 End Sub)
    End Sub

#End Region


#Region "DB events"

    'Entry added: rows are added but the row is not filled untel the NewEntryUpdated event is raised.
    Private Sub EntriesAddedHandler(ByVal rows As List(Of DataRow)) Handles _fileDBs.NewEntriesAdded
        ' BeginInvoke queues the work on the UI dispatcher and returns at once, so the table bound
        ' to the grid is changed on that thread; the other scanner handlers follow the same
        ' pattern.
        _dispatcher.BeginInvoke(
            Sub()
                EntriesAddedHandler_Impl(rows)
            End Sub)
    End Sub

    ''' <summary>
    ''' For each scanner row, an existing grid row found by path is refreshed; otherwise a new row
    ''' gets the next _ID and the key fields, is added and indexed, then filled. The key fields are
    ''' copied before AddRow because the index key is built from them.
    ''' </summary>
    Private Sub EntriesAddedHandler_Impl(ByVal rows As List(Of DataRow))
        _busyLabel.Set()
        For Each row In rows
            Dim guiRow As DataRow = Nothing
            guiRow = TryGetFileRow(row)
            If guiRow Is Nothing Then
                guiRow = _cytoDatatable.NewRow()
                guiRow("_ID") = columnidcntr
                guiRow("Folder path") = row("Folder path")
                guiRow("File name") = row("File name")
                columnidcntr += 1    'unique ID for each file
                AddRow(guiRow)
                NewUpdateRow(guiRow, row)
            Else
                NewUpdateRow(guiRow, row)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies every column of the scanner row into the grid row by column name, so the grid table
    ''' must have each of those columns. Opened is then recomputed from the current open-file list.
    ''' </summary>
    Private Sub NewUpdateRow(ByVal guiRow As DataRow, ByVal row As DataRow)
        _busyLabel.Set()
        For Each coln In row.Table.Columns
            guiRow(coln.ColumnName) = row(coln)
        Next

        setOpenedAttribute(guiRow)
    End Sub

    'updates row when new data is available.
    Private Sub EntryUpdatedHandler(ByVal r As DataRow) Handles _fileDBs.NewEntryUpdated
        _dispatcher.BeginInvoke(
            Sub()
                EntryUpdatedHandler_Impl(r)
            End Sub)
    End Sub

    ''' <summary>
    ''' Same lookup-or-create as EntriesAddedHandler_Impl for a single row, so an update for an
    ''' unknown file adds it.
    ''' </summary>
    Private Sub EntryUpdatedHandler_Impl(ByVal r As DataRow)
        _busyLabel.Set()
        Dim guiRow As DataRow = TryGetFileRow(r)
        If guiRow Is Nothing Then
            guiRow = _cytoDatatable.NewRow()
            guiRow("_ID") = columnidcntr
            guiRow("Folder path") = r("Folder path")
            guiRow("File name") = r("File name")
            columnidcntr += 1    'unique ID for each file
            AddRow(guiRow)
        End If

        NewUpdateRow(guiRow, r)
    End Sub

    Private Sub EntryErrorHandler(ByVal file As String, ByVal errorMsg As String) Handles _fileDBs.NewEntryError
        _dispatcher.BeginInvoke(
            Sub()
                EntryErrorHandler_Impl(file, errorMsg)
            End Sub)
    End Sub

    ''' <summary>
    ''' An unknown file gets a row keyed by the given path but with folder path and file name left
    ''' empty, so it cannot be found again through TryGetFileRow(row). The message goes into both
    ''' _ERROR and User remarks, so it shows in the grid and plain search finds it.
    ''' </summary>
    Private Sub EntryErrorHandler_Impl(ByVal file As String, ByVal errorMsg As String)
        _busyLabel.Set()
        Dim r As DataRow = TryGetFileRow(file)
        If r Is Nothing Then
            r = _cytoDatatable.NewRow()
            r("_ID") = columnidcntr
            columnidcntr += 1 'unique ID for each file
            AddRow(file, r)
        End If

        _cytoDatatable.Columns("_ERROR").ReadOnly = False
        r("_ERROR") = errorMsg
        r("User remarks") = errorMsg
        _cytoDatatable.Columns("_ERROR").ReadOnly = True
    End Sub

    Private Sub EntryDeleted(ByVal file As String) Handles _fileDBs.NewEntryDeleted
        _dispatcher.BeginInvoke(
            Sub()
                EntryDeleted_Impl(file)
            End Sub)
    End Sub

    ''' <summary>
    ''' A file that is not in the index is ignored.
    ''' </summary>
    Private Sub EntryDeleted_Impl(ByVal file As String)
        _busyLabel.Set()
        Dim r As DataRow = TryGetFileRow(file)
        If r IsNot Nothing Then
            RemoveRow(r)
        End If
    End Sub

#End Region

#Region "DataGridEvents"
    ''' <summary>
    ''' Returns the loaded folder settings, or creates a fresh DBFolders when none were loaded or
    ''' the loaded ones were dropped as outdated.
    ''' </summary>
    Public ReadOnly Property SourceFolders() As DBFolders
        Get
            If _sourceFolders Is Nothing Then
                _sourceFolders = New DBFolders
            End If
            Return _sourceFolders
        End Get
    End Property

    'doubleclick row
    Private Sub cytoDatagrid_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles CytoDBGrid.KeyDown
        If e.Key = Input.Key.Enter Then
            ' sender.currentitem is resolved at run time through late binding.
            Dim row As DataRowView = sender.currentitem
            If row IsNot Nothing Then
                Dim file As String = IO.Path.Combine(row("Folder path"), row("File name"))
                RaiseEvent fileDoubleClicked(file)   'Raise main form event
            End If
        ElseIf e.Key = Input.Key.Delete Then
            Dim rowids As List(Of Short) = getSelectedItems()
            If rowids.Count > 0 Then
                ' With a single selection the grid's current item is deleted, not the item at the
                ' selected index.
                If rowids.Count = 1 Then
                    Dim row As DataRowView = sender.currentitem
                    If row IsNot Nothing Then
                        Dim file As String = IO.Path.Combine(row("Folder path"), row("File name"))
                        If MsgBox("Are you sure you want to delete: " & row("File name") & "?", MsgBoxStyle.OkCancel, "Delete file") = MsgBoxResult.Ok Then
                            If My.Computer.FileSystem.FileExists(file) Then
                                My.Computer.FileSystem.DeleteFile(file)
                            End If
                        End If
                    End If
                Else
                    If MsgBox("Are you sure you want to delete " & rowids.Count & " files?", MsgBoxStyle.OkCancel, "Delete files") = MsgBoxResult.Ok Then
                        ' Paths are gathered in a first pass and the files deleted in a second; a
                        ' file already gone is skipped.
                        Dim files As New List(Of String)
                        For Each rowidx As Short In rowids

                            ' Selection indices are used as positions in CytoDBGrid.Items.
                            Dim row As Object = CytoDBGrid.Items(rowidx)
                            Dim file As String = IO.Path.Combine(row("Folder path"), row("File name"))
                            files.Add(file)
                        Next
                        For Each file As String In files
                            If My.Computer.FileSystem.FileExists(file) Then
                                My.Computer.FileSystem.DeleteFile(file)
                            End If
                        Next
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub cytoDatagrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles CytoDBGrid.MouseDoubleClick
        Dim row As DataRowView = sender.currentitem
        If row IsNot Nothing Then
            Dim file As String = IO.Path.Combine(row("Folder path"), row("File name"))
            RaiseEvent fileDoubleClicked(file) 'Raise main form event
        End If
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        RaiseEvent exportFilesClicked()
    End Sub

#End Region

    Private Sub btnSetDBFolders_Click(sender As Object, e As EventArgs) Handles btnSetDBFolders.Click
        RaiseEvent DbViewSelectFolders()
    End Sub

    ''' <summary>
    ''' Replaces the open-file list and recomputes Opened for every row; an exception part way
    ''' through leaves the remaining rows with their previous value.
    ''' </summary>
    Public Sub setOpenedFiles(ByVal filelist As List(Of String))
        _openedFiles = filelist
        Try
            For i As Integer = 0 To _cytoDatatable.Rows.Count - 1
                setOpenedAttribute(_cytoDatatable.Rows(i))
            Next
        Catch ex As Exception
            'Sometimes, datagrid is not done with sorting yet. In that case, just skip the action. The GUI will take care.
        End Try
    End Sub

    ''' <summary>
    ''' Both paths are normalised with GetFullPath and compared ignoring case, so C:\Data\.\A.cyz
    ''' and c:\data\a.CYZ count as the same file. Opened becomes False when the list is empty or
    ''' nothing matches.
    ''' </summary>
    Private Sub setOpenedAttribute(r As DataRow)
        _cytoDatatable.Columns("Opened").ReadOnly = False
        Dim found As Boolean
        For Each file As String In _openedFiles
            Dim pa2 = IO.Path.GetFullPath(IO.Path.Combine(r("Folder path"), r("File name")))
            Dim pa1 = IO.Path.GetFullPath(file)
            If pa2.Equals(pa1, StringComparison.OrdinalIgnoreCase) Then
                r("Opened") = True
                found = True
            End If
        Next
        If Not found Then r("Opened") = False
        _cytoDatatable.Columns("Opened").ReadOnly = True
    End Sub

    ''' <summary>
    ''' Collects the item index of each row in the selected cell ranges once, in selection order.
    ''' Indices are stored as Short, so CType throws OverflowException for a position above 32767.
    ''' </summary>
    Private Function getSelectedItems() As List(Of Short)
        Dim rowdids As New List(Of Short)
        For Each cellRange As SelectionCellRange In CytoDBGrid.SelectedCellRanges
            For rowIdx As Integer = cellRange.ItemRange.StartIndex To cellRange.ItemRange.EndIndex
                Dim row As DataRow = _cytoDatatable.Rows(rowIdx)
                If Not rowdids.Contains(CType(rowIdx, Short)) Then rowdids.Add(CType(rowIdx, Short))
            Next
        Next
        Return rowdids
    End Function

    ''' <summary>
    ''' Returns FilesNotLoaded as soon as a selected row has no serial number yet, even if an
    ''' earlier row already differed. Otherwise it returns FilesDifferent when any serial differs
    ''' from the workspace's, else FilesAreSame. An empty selection gives FilesAreSame, and with no
    ''' workspace each row is compared against an empty serial.
    ''' </summary>
    Public Function checkSelectedFilesFromSameInstrument(ByVal wsc As WorkspaceController) As checkFileResult
        Dim selrows As List(Of Short) = getSelectedItems()
        Dim serNo As String = ""
        If wsc IsNot Nothing Then serNo = wsc.Cytosettings.SerialNumber
        Dim otherSer As Boolean = False
        For Each rowidx As Short In selrows
            Dim row = CytoDBGrid.Items(rowidx)
            If TypeOf row("Serial number") Is System.DBNull Then
                'file not loaded yet
                Return checkFileResult.FilesNotLoaded
            End If
            If serNo <> row("Serial number") Then otherSer = True
        Next
        If otherSer Then
            Return checkFileResult.FilesDifferent
        End If
        Return checkFileResult.FilesAreSame
    End Function


    ''' <summary>
    ''' Returns the full paths of the selected rows, read from the grid's items in selection order.
    ''' </summary>
    Public Function SelectedFiles() As List(Of String)
        Dim files As New List(Of String)
        Dim rowdids As List(Of Short) = getSelectedItems()

        For Each rowidx As Short In rowdids
            Dim row = CytoDBGrid.Items(rowidx)
            files.Add(IO.Path.Combine(row("Folder path"), row("File name")))
        Next
        Return files
    End Function

    ''' <summary>
    ''' Result of checkSelectedFilesFromSameInstrument.
    ''' </summary>
    Public Enum checkFileResult
        FilesDifferent
        FilesAreSame
        FilesNotLoaded
    End Enum

#Region "Layout"

    ''' <summary>
    ''' Switches to another settings file and forgets the current settings, so loadLayout reads the
    ''' new file.
    ''' </summary>
    Public Sub loadLayout(ByVal columnSettingsPath As String)
        _columnSettingsPath = columnSettingsPath
        _dataBaseViewSettings = Nothing
        loadLayout()
    End Sub

    ''' <summary>
    ''' Reads the layout settings, applies column visibility, width and position, replaces the grid
    ''' grouping with the saved group levels, then writes the resulting state straight back. It
    ''' casts ItemsSource to DataGridCollectionView, so InitFileDataTable must have run.
    ''' </summary>
    Private Sub loadLayout()
        Dim dgcv As DataGridCollectionView
        Try
            ' A missing or unreadable file leaves the settings Nothing, which the check below
            ' turns into defaults.
            _dataBaseViewSettings = Serializing.Serializing.loadFromFile(_columnSettingsPath)
        Catch ex As Exception
            'nevermind setting have not yet been saved
        End Try

        ' Missing, unreadable or older settings give the database view's default columns, grouped
        ' by folder. saveLayout at the end writes the grid's current state back, so the file then
        ' matches the present columns.
        If _dataBaseViewSettings Is Nothing OrElse _dataBaseViewSettings.Version.needsUpgrade(DatabaseViewSettings.CURRENT_VERSION) Then
            _dataBaseViewSettings = New DatabaseViewSettings(DatabaseViewSettings.initMode.db)
        End If

        updateFileColumnsVisibility()

        ' set grouping
        dgcv = CytoDBGrid.ItemsSource
        dgcv.GroupDescriptions.Clear()
        For levelDescriptionIdx As Integer = 0 To _dataBaseViewSettings.GroupLevelDescriptions.Count - 1
            dgcv.GroupDescriptions.Add(New DataGridGroupDescription(_dataBaseViewSettings.GroupLevelDescriptions(levelDescriptionIdx)))
        Next
        saveLayout()
    End Sub

    ''' <summary>
    ''' Hides every column first, so a column absent from the settings stays hidden. Titles,
    ''' visibility, widths and positions are parallel lists sharing one index, as saveLayout writes
    ''' them. When applying them throws NullReferenceException, the settings are replaced by an
    ''' empty set and the columns handled before the failure keep their new state.
    ''' </summary>
    Private Sub updateFileColumnsVisibility()
        ' first hide all columns
        For col As Integer = 0 To CytoDBGrid.Columns.Count - 1
            CytoDBGrid.Columns(col).Visible = False
        Next

        Try
            For idx As Integer = 0 To _dataBaseViewSettings.ColumnTitles.Count - 1
                CytoDBGrid.Columns(_dataBaseViewSettings.ColumnTitles(idx)).Visible = _dataBaseViewSettings.ColumnVisibles(idx)
                CytoDBGrid.Columns(_dataBaseViewSettings.ColumnTitles(idx)).Width = _dataBaseViewSettings.ColumnWidths(idx)
                CytoDBGrid.Columns(_dataBaseViewSettings.ColumnTitles(idx)).VisiblePosition = _dataBaseViewSettings.ColumnVisiblePositions(idx)
            Next
        Catch ex As NullReferenceException
            'shame on me: someone deleted the setting file
            _dataBaseViewSettings = New DatabaseViewSettings(DatabaseViewSettings.initMode.empty)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the settings from the grid: the title of each group level, then for each column its
    ''' title, width, visible position and visibility at the same index in four parallel lists. A
    ''' failed write only beeps; the in-memory settings still hold the new values.
    ''' </summary>
    Private Sub saveLayout()
        _dataBaseViewSettings.GroupLevelDescriptions = New List(Of String)
        For levelDescriptionIdx As Integer = 0 To CytoDBGrid.GroupLevelDescriptions.Count - 1
            _dataBaseViewSettings.GroupLevelDescriptions.Add(CType(CytoDBGrid.GroupLevelDescriptions.Item(levelDescriptionIdx).Title, String))
        Next

        _dataBaseViewSettings.ColumnTitles = New List(Of String)
        _dataBaseViewSettings.ColumnWidths = New List(Of Integer)
        _dataBaseViewSettings.ColumnVisiblePositions = New List(Of Integer)
        _dataBaseViewSettings.ColumnVisibles = New List(Of Boolean)

        For colIdx As Integer = 0 To CytoDBGrid.Columns.Count - 1
            _dataBaseViewSettings.ColumnTitles.Add(CytoDBGrid.Columns(colIdx).Title)
            ' CInt rounds the width to a whole number, so 80.6 is stored as 81.
            _dataBaseViewSettings.ColumnWidths.Add(CInt(CytoDBGrid.Columns(colIdx).Width))
            _dataBaseViewSettings.ColumnVisiblePositions.Add(CytoDBGrid.Columns(colIdx).VisiblePosition)
            _dataBaseViewSettings.ColumnVisibles.Add(CytoDBGrid.Columns(colIdx).Visible)
        Next

        Try
            Serializing.Serializing.SaveToFile(_columnSettingsPath, _dataBaseViewSettings)
        Catch ex As Exception
            Beep()
        End Try
    End Sub

#End Region

#Region "search"

    ''' <summary>
    ''' Rebuilds the query list, then assigns a new Filter delegate so the view filters again with
    ''' it.
    ''' </summary>
    Private Sub cmbDatabaseSearch_textChanged()
        createQueries()
        CType(CytoDBGrid.ItemsSource, DataGridCollectionView).Filter = (Function(a) DBFilter_handle(a))
    End Sub

    ''' <summary>
    ''' Adds the trimmed, lower-cased search to the history unless it is already there, then saves
    ''' the whole list to My.Settings.DBFilters. The oldest entry is dropped once the list reaches
    ''' 20: 19 entries plus a new one make 20, index 0 is removed, and 19 remain.
    ''' </summary>
    Private Sub cmbDatabaseSearch_lostFocus()
        Dim txt As String = cmbDatabaseSearch.Text.Trim.ToLower
        If txt = "" Then
            Return
        End If

        For Each el As String In cmbDatabaseSearch.Items
            If el = txt Then Return
        Next

        cmbDatabaseSearch.Items.Add(txt)
        If cmbDatabaseSearch.Items.Count >= 20 Then
            cmbDatabaseSearch.Items.RemoveAt(0)
        End If

        Dim col As New Specialized.StringCollection
        For Each el As String In cmbDatabaseSearch.Items
            col.Add(el)
        Next
        My.Settings.DBFilters = col
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Builds a lower-cased copy of the format table, because createQueries lower-cases column
    ''' names and DBFilter_handle looks formats up by them. It then restores the search history and
    ''' the last filter, or shows the example query in gray when none was saved.
    ''' </summary>
    Private Sub initDBSearch()
        Dim formatDic = cyzDB.GetAllFileColumns(cyzDB.modeEnum.cytoFileMode).Item3

        formatDic_lower = New Dictionary(Of String, String)
        For Each x As KeyValuePair(Of String, String) In formatDic
            formatDic_lower.Add(x.Key.ToLower, x.Value)
        Next

        'Load existing filters
        If My.Settings.DBFilters IsNot Nothing Then
            For Each el In My.Settings.DBFilters
                cmbDatabaseSearch.Items.Add(el)
            Next
        End If

        If My.Settings.currentDBFilter = "" Then
            cmbDatabaseSearch.Text = exampleQuery
            cmbDatabaseSearch.Foreground = Brushes.Gray
        Else
            cmbDatabaseSearch.Text = My.Settings.currentDBFilter
        End If
    End Sub

    ''' <summary>
    ''' Parses the search text into queries. The text is lower-cased and split at each colon; the
    ''' last word before a colon names a column, with underscores read as spaces, and the text up to
    ''' the next column name is its value. Words before the first column name, or the whole text
    ''' when there is no colon, become a plain query. For example, beads count:&gt;5 gives a plain
    ''' query beads and a count query &gt;5.
    ''' </summary>
    Private Sub createQueries()
        queries = New List(Of searchQuery)
        Const exampleQuery As String = "Example: ""beads"""
        ' The example text shown in gray leaves the query list empty, which shows every row.
        If exampleQuery = cmbDatabaseSearch.Text Then Return

        cmbDatabaseSearch.Foreground = Brushes.Black
        My.Settings.currentDBFilter = cmbDatabaseSearch.Text
        Dim txt As String = cmbDatabaseSearch.Text.Trim.ToLower
        ' Empty text also leaves the list empty.
        If txt = "" Then Return

        Dim pts() As String = txt.Split(":")
        For i As Integer = 0 To pts.Count - 2
            Dim pt As String = pts(i)
            Dim columnspl() As String = pt.Split(" ")
            If i = 0 Then
                'Plain text
                If columnspl.Count > 1 Then
                    Dim query As New searchQuery
                    query.column = "plain"
                    query.text = pt.Substring(0, pt.Length - columnspl(columnspl.Count - 1).Length).Trim
                    queries.Add(query)
                End If
                ' pt equals pts(0) at this point, so txt becomes empty whenever the text has a
                ' colon, and the trailing plain query below is added only for text without one.
                txt = pts(0).Substring(0, pts(0).Length - pt.Length)
            End If
            ' An empty segment, as in text starting with a colon or with two adjacent colons, sets
            ' queries to Nothing, and DBFilter_handle then hides every row.
            If pt = "" Then
                queries = Nothing
                Return
            End If
            Dim column As String = columnspl(columnspl.Count - 1).Replace("_", " ")
            Dim value As String = pts(i + 1)
            ' For each segment but the last, the final word is the next column name and is cut off
            ' the value. The value keeps its surrounding spaces, so count: >5 gives the text "
            ' >5", which is not read as a comparison below.
            If i <> pts.Count - 2 Then
                Dim temp() As String = value.Split(" ")
                Dim nextcolumn As String = temp(temp.Count - 1)
                value = value.Substring(0, value.Length - nextcolumn.Length)
            End If
            If value <> "" Then
                'open query of the form "column: value"
                Dim query As New searchQuery
                query.column = column
                query.text = value
                queries.Add(query)
            End If
        Next
        'last part could contain plain text search
        If txt <> "" Then
            Dim query As New searchQuery
            query.column = "plain"
            query.text = txt
            queries.Add(query)
        End If

        Dim tempqueries As New List(Of searchQuery)
        For Each query As searchQuery In queries
            Dim mode As queryEnum = queryEnum.unknown
            ' A leading > or < followed by at least one character means greater or smaller; a ..
            ' with something after it means range. Anything else stays unknown and is matched as
            ' text.
            If query.text.StartsWith(">") And query.text.Length > 1 Then
                mode = queryEnum.greater
            ElseIf query.text.StartsWith("<") And query.text.Length > 1 Then
                mode = queryEnum.smaller
            Else
                Dim index As Integer = query.text.IndexOf("..")
                ' index below Length - 2 requires text after the dots: "1.." (index 1, length 3)
                ' stays unknown, while "..5" (index 0) is a range with an empty minimum.
                If index >= 0 And index < query.text.Length - 2 Then
                    mode = queryEnum.range
                Else
                    'No advanced filters, search for plain text
                End If
            End If
            ' Only a column that exists and has a comparison mode becomes a typed query. The text
            ' is split into bounds: 10..20 gives min 10 and max 20 (Substring(4, 6 - 2 - 2)), >5
            ' gives min 5, <5 gives max 5.
            If _cytoDatatable.Columns.Contains(query.column) And mode <> queryEnum.unknown Then
                Dim min As String = ""
                Dim max As String = ""
                If mode = queryEnum.range Then
                    Dim index As Integer = query.text.IndexOf("..")
                    min = query.text.Substring(0, index)
                    max = query.text.Substring(index + 2, query.text.Length - 2 - index)
                ElseIf mode = queryEnum.greater Then
                    min = query.text.Substring(1, query.text.Length - 1)
                ElseIf mode = queryEnum.smaller Then
                    max = query.text.Substring(1, query.text.Length - 1)
                End If
                ' min and max are converted to Date or Double by implicit conversion. If either
                ' fails, query still holds the untyped original, so the text is matched as plain
                ' column text instead, as it is for a text column. A bound left empty keeps the type's
                ' default value.
                Try
                    ' Date columns get a Date query and any other non-String column a Double
                    ' query. The typed query carries no text, which is how DBFilter_handle routes
                    ' it to the comparison branch.
                    If _cytoDatatable.Columns(query.column).DataType Is GetType(Date) Then
                        Dim tempQuery As New searchQuery(Of Date)
                        tempQuery.mode = mode
                        If min <> "" Then tempQuery.range_min = min
                        If max <> "" Then tempQuery.range_max = max
                        tempQuery.column = query.column
                        query = tempQuery
                    ElseIf _cytoDatatable.Columns(query.column).DataType IsNot GetType(String) Then
                        Dim tempQuery As New searchQuery(Of Double)
                        tempQuery.mode = mode
                        If min <> "" Then tempQuery.range_min = min
                        If max <> "" Then tempQuery.range_max = max
                        tempQuery.column = query.column
                        query = tempQuery
                    End If
                Catch ex As InvalidCastException
                    'Input field is not a number or proper date
                End Try
            End If
            tempqueries.Add(query)
        Next
        queries = tempqueries
    End Sub

    ''' <summary>
    ''' Returns True as soon as one query matches, so queries combine as OR; Nothing hides every row
    ''' and an empty list shows every row. A plain query matches a substring of file name, Folder or
    ''' User remarks. A typed query compares the column value, inclusive at the lower bound and
    ''' exclusive at the upper, and a row with an empty value in that column does not match it.
    ''' </summary>
    Private Function DBFilter_handle(ByVal item As DataRowView) As Boolean
        If queries Is Nothing Then Return False
        If queries.Count = 0 Then Return True
        Try
            For Each query As searchQuery In queries
                If query.column = "plain" Then
                    Dim fn As String = item("File name").ToString.ToLower
                    Dim fol As String = item("Folder").ToString.ToLower
                    Dim remark As String = item("User remarks").ToString.ToLower
                    If fn.Contains(query.text) Or fol.Contains(query.text) Or remark.Contains(query.text) Then
                        Return True
                    End If
                Else
                    If item.Row.Table.Columns.Contains(query.column) Then
                        ' Only typed queries arrive here without text, since createQueries adds
                        ' column queries only with a non-empty value.
                        If query.text Is Nothing Or query.text = "" Then
                            'Only column given -> display only if there is a value in the column
                            Dim value As Object = item(query.column)
                            If value Is System.DBNull.Value OrElse String.IsNullOrEmpty(value.ToString) Then
                                Continue For
                            End If

                            If TypeOf query Is searchQuery(Of Date) Then
                                Dim dateQuery As searchQuery(Of Date) = query

                                ' With 10..20 on a numeric column, values 10 and 19.9 match and 20
                                ' does not; with >5 a value of exactly 5 matches.
                                If (dateQuery.mode = queryEnum.range AndAlso value >= dateQuery.range_min And value < dateQuery.range_max) OrElse
                                  (dateQuery.mode = queryEnum.greater AndAlso value >= dateQuery.range_min) OrElse
                                  (dateQuery.mode = queryEnum.smaller AndAlso value < dateQuery.range_max) Then

                                    Return True
                                Else
                                    Continue For
                                End If

                            ElseIf TypeOf query Is searchQuery(Of Double) Then
                                Dim doubleQuery As searchQuery(Of Double) = query

                                If (doubleQuery.mode = queryEnum.range AndAlso value >= doubleQuery.range_min And value < doubleQuery.range_max) OrElse
                                  (doubleQuery.mode = queryEnum.greater AndAlso value >= doubleQuery.range_min) OrElse
                                  (doubleQuery.mode = queryEnum.smaller AndAlso value < doubleQuery.range_max) Then

                                    Return True
                                Else
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        End If

                        'Check if String datatype contains the query text
                        Dim value2 As String = item(query.column).ToString
                        If formatDic_lower.ContainsKey(query.column) Then
                            value2 = String.Format("{0:" & formatDic_lower(query.column) & "}", item(query.column))
                        End If
                        value2 = value2.ToLower
                        If value2.Contains(query.text) Then Return True
                    End If
                End If
            Next
        Catch ex As IndexOutOfRangeException
            'Was not never able to reproduce it, but sometimes an index out of range exception is thrown when the UI is getting updated.
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lower-cased column title mapped to its format string, filled by initDBSearch.
    ''' </summary>
    Private formatDic_lower As Dictionary(Of String, String)
    Private Const exampleQuery As String = "Example: ""beads"""
    ''' <summary>
    ''' Current parsed search; Nothing means the text had an empty segment and every row is hidden.
    ''' </summary>
    Private queries As List(Of searchQuery)
    ''' <summary>
    ''' unknown means the query text is matched as plain text.
    ''' </summary>
    Public Enum queryEnum
        unknown
        greater
        smaller
        range
    End Enum

    ''' <summary>
    ''' column holds a lower-cased column title, or plain for a search in file name, Folder and User
    ''' remarks; text holds the value to look for.
    ''' </summary>
    Private Class searchQuery
        Public column As String
        Public text As String
    End Class

    ''' <summary>
    ''' Comparison query whose range_min and range_max are typed bounds for a Date or numeric
    ''' column.
    ''' </summary>
    Private Class searchQuery(Of t) : Inherits searchQuery
        Public mode As queryEnum
        Public range_min As t
        Public range_max As t
    End Class

#End Region

#Region "Column selector"

    ''' <summary>
    ''' Builds the column chooser in columnddc. Each category from Item2 gets a submenu, with Opened
    ''' added under File. Each column whose title does not start with an underscore becomes a
    ''' checkable item, under its category or directly in columnddc when it has none, and is checked
    ''' from the saved visibility. Category submenus, sorted by header with their items sorted too,
    ''' are appended after the uncategorised items. It reads _dataBaseViewSettings, so loadLayout
    ''' must have run.
    ''' </summary>
    Private Sub InitColumnSelectorClicked()
        Dim ColumnTitles_Formats As Dictionary(Of String, String) = cyzDB.GetAllFileColumns(cyzDB.modeEnum.cytoFileMode).Item2
        ColumnTitles_Formats.Add("Opened", "File")
        Dim fileCats As New List(Of String)
        Dim FileMenuItems As New Dictionary(Of String, MenuItem)

        For Each column As ColumnBase In CytoDBGrid.Columns
            If ColumnTitles_Formats.ContainsKey(column.Title) Then
                Dim cat As String = ColumnTitles_Formats(column.Title)
                If Not fileCats.Contains(cat) Then
                    fileCats.Add(cat)
                    Dim tsiCat As New StackPanel
                    Dim cmCat As New MenuItem
                    cmCat.Header = cat
                    AddHandler cmCat.MouseMove, AddressOf MenuItem_MouseMove
                    FileMenuItems.Add(cat, cmCat)
                    columnddc.Children.Add(tsiCat)
                End If
            End If
        Next

        Dim countr As Integer = 0
        For Each column As ColumnBase In CytoDBGrid.Columns
            If Not column.Title.StartsWith("_") Then
                Dim title As String = column.Title
                Dim cm As New MenuItem
                cm.Header = title
                AddHandler cm.Click, AddressOf columnSelectorContextMenuItemClicked
                If ColumnTitles_Formats.ContainsKey(column.Title) Then
                    Dim cat As String = ColumnTitles_Formats(column.Title)
                    FileMenuItems.Item(cat).Items.Add(cm)
                Else
                    columnddc.Children.Add(cm)
                End If
                cm.IsCheckable = True
                ' A column missing from the settings starts unchecked.
                Dim columnidx As Integer = _dataBaseViewSettings.ColumnTitles.IndexOf(title)
                If columnidx >= 0 Then
                    cm.IsChecked = _dataBaseViewSettings.ColumnVisibles(columnidx)
                End If
                countr += 1
            End If
        Next

        'sort the menu items
        For Each menuitm As MenuItem In FileMenuItems.Values
            ReOrderAlfabetic(menuitm)
        Next

        Dim listToSort = FileMenuItems.Values.ToArray

        Array.Sort(Of MenuItem)(listToSort, Function(tsiA As MenuItem, tsiB As MenuItem) tsiA.Header.CompareTo(tsiB.Header))
        For index As Integer = 0 To listToSort.Length - 1
            listToSort(index).IsEnabled = True
            columnddc.Children.Add(listToSort(index))
        Next
    End Sub

    ''' <summary>
    ''' The items are copied out, sorted by header and re-added; Clear detaches them first so they
    ''' can be added again in the new order.
    ''' </summary>
    Private Sub ReOrderAlfabetic(sortMePleaseToolStripMenuItem As MenuItem)
        Dim listToSort As MenuItem() = New MenuItem(sortMePleaseToolStripMenuItem.Items.Count - 1) {}
        sortMePleaseToolStripMenuItem.Items.CopyTo(listToSort, 0)

        Array.Sort(Of MenuItem)(listToSort, Function(tsiA As MenuItem, tsiB As MenuItem) tsiA.Header.CompareTo(tsiB.Header))

        sortMePleaseToolStripMenuItem.Items.Clear()
        For Each tsi As MenuItem In listToSort
            sortMePleaseToolStripMenuItem.Items.Add(tsi)
        Next
    End Sub

    ''' <summary>
    ''' Flips the clicked column's visibility in the settings, saves them and reapplies all columns.
    ''' The menu header must be one of the saved titles, since IndexOf gives -1 otherwise.
    ''' </summary>
    Private Sub columnSelectorContextMenuItemClicked(sender As Object, e As RoutedEventArgs)
        Dim _mnu As MenuItem = CType(sender, MenuItem)
        Dim columnidx As Integer = _dataBaseViewSettings.ColumnTitles.IndexOf(_mnu.Header)
        _dataBaseViewSettings.ColumnVisibles(columnidx) = _mnu.IsChecked

        Try
            Serializing.Serializing.SaveToFile(_columnSettingsPath, _dataBaseViewSettings)
        Catch ex As Exception
            Beep()
        End Try

        updateFileColumnsVisibility()
    End Sub

    ''' <summary>
    ''' Opens a category submenu on hover instead of waiting for a click.
    ''' </summary>
    Private Sub MenuItem_MouseMove(sender As Object, e As RoutedEventArgs)
        Dim mi = DirectCast(sender, MenuItem)
        mi.IsSubmenuOpen = True
    End Sub


#End Region

#Region "RemoteConnection"


    ''' <summary>
    ''' The remote properties read and write the settings held by the scanner's remote client.
    ''' </summary>
    Public Property RemoteSerNr As String
        Get
            Return _fileDBs.RemoteClient.Remotesettings.SerNr
        End Get
        Set(value As String)
            _fileDBs.RemoteClient.Remotesettings.SerNr = value
        End Set
    End Property
    Public Property RemoteMode As SolraVik.Remote.Mode
        Get
            Return _fileDBs.RemoteClient.Remotesettings.Mode
        End Get
        Set(value As SolraVik.Remote.Mode)
            ' Switching to any remote mode starts the client on first use and passes the current
            ' source folders to the scanner again after init; the new mode is stored only after
            ' that.
            If value <> SolraVik.Remote.Mode.NoRemote AndAlso _fileDBs.RemoteClient.isStarted = False Then
                _fileDBs.RemoteClient.init()
                If _fileDBs.SourceFolders IsNot Nothing Then
                    _fileDBs.UpdateSourceFolders(_fileDBs.SourceFolders)
                End If
            End If
            _fileDBs.RemoteClient.Remotesettings.Mode = value
        End Set
    End Property
    Public Property RemoteServerAddress As String
        Get
            Return _fileDBs.RemoteClient.Remotesettings.ServerAddress
        End Get
        Set(value As String)
            _fileDBs.RemoteClient.Remotesettings.ServerAddress = value
        End Set
    End Property
    Public ReadOnly Property RemoteClient As SolraVik.Remote.FileClient
        Get
            Return _fileDBs.RemoteClient
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Hides the toolbar's overflow part and clears the main panel margin by finding those named
    ''' parts in the toolbar's template; a template without them is left as is.
    ''' </summary>
    Private Sub ToolBar_Loaded(sender As Object, e As RoutedEventArgs)
        Dim toolBar = TryCast(sender, ToolBar)
        Dim overflowGrid = TryCast(toolBar.Template.FindName("OverflowGrid", toolBar), FrameworkElement)
        If overflowGrid IsNot Nothing Then
            overflowGrid.Visibility = Visibility.Collapsed
        End If
        Dim mainPanelBorder = TryCast(toolBar.Template.FindName("MainPanelBorder", toolBar), FrameworkElement)
        If mainPanelBorder IsNot Nothing Then
            mainPanelBorder.Margin = New Thickness()
        End If
    End Sub

    ''' <summary>
    ''' Saving happens only once layout settings exist, that is after loadLayout has run; any error
    ''' while saving is ignored.
    ''' </summary>
    Private Sub ctrlCytoDB_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded
        Try
            If _dataBaseViewSettings IsNot Nothing Then
                saveLayout()
                saveDataTableToFile()
            End If

        Catch ex As Exception
            'just skip... nothing to save....
        End Try
    End Sub

    ''' <summary>
    ''' The table is written only after the scanner reports InitDone. A copy is stored with the
    ''' current version, so InitFileDataTable on the next start accepts it until that version
    ''' changes.
    ''' </summary>
    Private Sub saveDataTableToFile()
        Try
            If _fileDBs.InitDone Then
                Dim CytoDatatableFile As New CytoDatatableFile
                CytoDatatableFile.cytoDatatable = _cytoDatatable.Copy
                Serializing.Serializing.SaveToFile(_dbtablefile, CytoDatatableFile)
            End If
        Catch ex As Exception
            _log.Error("Saving datatable error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Serialized wrapper for the cached table; version is set when the object is created and
    ''' checked by InitFileDataTable.
    ''' </summary>
    <Serializable>
    Public Class CytoDatatableFile
        Public cytoDatatable As DataTable
        Public version As Serializing.Serializing.VersionTrackableClass = CytoDB.CURRENT_VERSION
    End Class


    ''' <summary>
    ''' Order matters: InitFileDataTable binds the grid that loadLayout and the search filter use,
    ''' and the column chooser reads the settings that loadLayout loads. Outdated or versionless
    ''' folder settings are dropped, so SourceFolders creates fresh ones. As an Async Sub it returns
    ''' to the caller at the Await, and the remaining steps run afterwards.
    ''' </summary>
    Public Async Sub Initialize(ByVal sourcefoldersSettingsPath As String, ByVal columnSettingsPath As String, ByVal dbtablefile As String)
        _columnSettingsPath = columnSettingsPath
        _sourcefoldersSettingsPath = sourcefoldersSettingsPath
        _dbtablefile = dbtablefile

        InitFileDataTable()
        Try
            'Load sourceFolders only when available.
            _sourceFolders = Serializing.Serializing.loadFromFile(_sourcefoldersSettingsPath)
            If _sourceFolders.Version Is Nothing OrElse _sourceFolders.Version.needsUpgrade(DBFolders.CURRENT_VERSION) Then
                _sourceFolders = Nothing
            End If
        Catch ex As Exception
            'Settings file not found (yet)
        End Try

        CleanUpdateAllDb(Await SourceFolders.updateSourceFoldersAsync)
        loadLayout()

        InitColumnSelectorClicked()
        initDBSearch()
        busyLabelAnimator()
    End Sub

    'update sourcefolders, remove old files from db, add new files to db.
    'This function maybe slow and should be called after initialisation.
    Private Async Sub sourceFoldersChange_handle() Handles _sourceFolders.sourceFoldersChange, _fileDBs.SourceFoldersChanged
        _busyLabel.Set()
        'First, reload the folders. Others may eventually have been changed with a differnt program (DBfolder program for example), which triggers a reload without our knowledge.
        Try
            _sourceFolders = Serializing.Serializing.loadFromFile(_sourcefoldersSettingsPath)
        Catch ex As Exception
            _log.ErrorFormat(String.Format("Could not load sourfolder settings file: '{0}'", _sourcefoldersSettingsPath), ex)
        End Try
        'Then update the serverFolders.
        CleanUpdateAllDb(Await SourceFolders.updateSourceFoldersAsync)
    End Sub

    ''' <summary>
    ''' Pauses the scanner, prunes rows on a background task, then hands the folders to the scanner
    ''' and resumes it. ConfigureAwait(True) continues on the captured context, the UI thread when
    ''' called through CleanUpdateAllDb. A row stays only if its folder path starts with one of the
    ''' source folders and its file exists; the prefix test is case-sensitive, so c:\data does not
    ''' match a source C:\Data.
    ''' </summary>
    Public Async Sub updateDatatable(ByVal sourceFolders As List(Of String), ByVal db As DataTable)
        _fileDBs.pauseScanner()

        Await Task.Run(Sub()
                           Dim removeLst As New List(Of DataRow)
                           'For all rows:
                           '-Remove when outside our source folder
                           '-Remove when file doesn't exist (anymore)
                           For Each row As DataRow In db.Rows
                               _busyLabel.Set()
                               ' A row that EntryErrorHandler_Impl made has no folder path or file name (DBNull): as ""
                               ' it lies in no source folder and goes like any other row outside them.
                               Dim folder As String = row("Folder path").ToString()
                               Dim file As String = row("File name").ToString()
                               Dim isInSource As Boolean = False
                               For Each path In sourceFolders
                                   If folder.StartsWith(path) Then
                                       isInSource = True
                                       Exit For
                                   End If
                               Next
                               If isInSource = False OrElse Not My.Computer.FileSystem.FileExists(IO.Path.Combine(folder, file)) Then
                                   removeLst.Add(row)
                               End If
                           Next
                           ' Rows are removed after the scan because removing them from Rows
                           ' inside the For Each would break its enumeration.
                           For Each ele In removeLst
                               db.Rows.Remove(ele)
                           Next
                       End Sub).ConfigureAwait(True)
        ' The scanner receives the folders only after pruning is complete.
        _fileDBs.UpdateSourceFolders(sourceFolders)

        _fileDBs.resumeScanner()
    End Sub

End Class
