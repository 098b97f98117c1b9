''' <summary>
''' This class has a datatable with the field FileInfo.
''' Fields are used to watch each file.
''' The datatable contains these columns with the columnheaders:
''' - ShowField: whether the field is shown.
''' - Group of the info (General, Results, Measurement, Waveform, CBB)
''' - Setting, probably column name in the file structure.
''' - Value: the value at the selected column for the selected file.
''' </summary>
Public Class FileInfoDataModel
    Inherits DataModel
    Public Const SHOW_FIELD_COLUMN_NAME As String = "ShowField"
    Public Const GROUP_COLUMN_NAME As String = "Group"
    Public Const NAME_COLUMN_NAME As String = "Setting"
    Public Const VALUE_COLUMN_NAME As String = "Value"

    Private _fileInfo As New DataTable("FileInfo")
    Private WithEvents _workspace As WorkspaceController
    Private _changingVisibility As Boolean = False

    ''' <summary>
    ''' Only ShowField is editable. Setting is the primary key, so every row needs a distinct name.
    ''' </summary>
    Public Sub New()
        Dim c As DataColumn = New DataColumn
        c.ReadOnly = False
        c.ColumnName = SHOW_FIELD_COLUMN_NAME
        c.DataType = GetType(Boolean)

        Dim d As DataColumn = New DataColumn
        d.ReadOnly = True
        d.ColumnName = GROUP_COLUMN_NAME
        d.DataType = GetType(String)

        Dim e As DataColumn = New DataColumn
        e.ReadOnly = True
        e.ColumnName = NAME_COLUMN_NAME
        e.DataType = GetType(String)

        Dim f As DataColumn = New DataColumn
        f.ReadOnly = True
        f.ColumnName = VALUE_COLUMN_NAME
        f.DataType = GetType(String)

        _fileInfo.Columns.Add(c)
        _fileInfo.Columns.Add(d)
        _fileInfo.Columns.Add(e)
        _fileInfo.Columns.Add(f)

        _fileInfo.PrimaryKey = New DataColumn() {e}
    End Sub

    ''' <summary>
    ''' Get the formated file-record. To display a data/time format f.i.
    ''' </summary>
    ''' <param name="file">FileInfo object for identifying th</param>
    ''' <param name="columnName">The columnname, to find the right format</param>
    ''' <param name="formatting">The format-code in visual basic format</param>
    Public Function GetFormattedFilesCell(ByVal [file] As IO.FileInfo, ByVal dfw As SolraVik.Data.DataFileWrapper, ByVal columnName As String, ByVal formatting As Dictionary(Of String, String)) As String
        ' Nothing and NaN Double or Single values show as "-". Other types are passed through to
        ' formatting.
        Dim value As Object = SolraVik.Data.DataBase.cyzDB.getFilesCell([file], dfw, columnName)

        If value Is Nothing Then
            Return "-"
        Else
            Select Case value.GetType
                Case GetType(Double)
                    If Double.IsNaN(CType(value, Double)) Then
                        Return "-"
                    End If
                Case GetType(Single)
                    If Single.IsNaN(CType(value, Single)) Then
                        Return "-"
                    End If
            End Select
        End If

        If (formatting.ContainsKey([columnName])) Then
            ' The format code is put into a composite format, for example "0.00" gives "{0:0.00}",
            ' so 3.14159 shows as "3.14".
            Return String.Format("{0:" + formatting([columnName]) + "}", value)
        Else
            ' Without a format code the value goes through VB's String conversion.
            Return CType(value, String)
        End If
    End Function

    ''' <summary>
    ''' Set a given datafilewrapper
    ''' </summary>
    Public Sub SetDataFileWrapper(ByVal filename As String, ByVal dfw As SolraVik.Data.DataFileWrapper, ByVal workspace As WorkspaceController)
        ' Rows are added without clearing the table. A second call that repeats a Setting name
        ' throws a ConstraintException from the primary key.
        _workspace = workspace

        ' set a new datatable, based on columns and use the rows on lookups

        'This is a different column list from the one in the file grid.. (advanced/general)
        Dim tpl = SolraVik.Data.DataBase.cyzDB.GetAllFileColumns(SolraVik.Data.DataBase.cyzDB.modeEnum.advanced)
        Dim columns = tpl.Item1
        Dim columnGroups = tpl.Item2
        Dim formatting As Dictionary(Of String, String) = tpl.Item3
        Dim fi = New IO.FileInfo(filename)

        For i = 0 To columns.Count - 1
            ' set now the columns.. value is retrieved in initialization-stap. Only selection/unselection should be done now..
            Dim name = columns(i).ColumnName
            Dim groupName = columnGroups(name)
            Dim value = GetFormattedFilesCell(fi, dfw, name, formatting)

            Dim r = _fileInfo.NewRow
            ' The initial visibility comes from the workspace, not from the file.
            r(SHOW_FIELD_COLUMN_NAME) = _workspace.GetFileInfoColumnVisibility(name)
            r(GROUP_COLUMN_NAME) = groupName
            r(NAME_COLUMN_NAME) = name
            r(VALUE_COLUMN_NAME) = value
            _fileInfo.Rows.Add(r)
        Next

        DispatchPropertyChanged("Table")
    End Sub

    ''' <summary>
    ''' SetVisibility according to selection in the ui file-grid
    ''' </summary>
    Public Sub SetVisibility(ByVal rowName As String, ByVal visible As Boolean)
        Try
            ' While this flag is set, UpdateVisibility still refreshes the rows but skips the
            ' Table notification, so a toggle made in this table does not rebuild its own view.
            _changingVisibility = True

            _workspace.SetFileInfoColumnVisibility(rowName, visible)
        Finally
            ' This is reset in Finally so that a failing workspace call cannot block later
            ' notifications.
            _changingVisibility = False
        End Try
    End Sub

    ''' <summary>
    ''' Set visibility according to the workspace settings and update the datatable.
    ''' </summary>
    Private Sub UpdateVisibility()
        For Each r As DataRow In _fileInfo.Rows
            ' Every row is read back from the workspace, so rows follow changes made anywhere
            ' else.
            r(SHOW_FIELD_COLUMN_NAME) = _workspace.GetFileInfoColumnVisibility(r.Item(NAME_COLUMN_NAME).ToString)
        Next
        If _changingVisibility = False Then
            DispatchPropertyChanged("Table")
        End If
    End Sub

    ''' <summary>
    ''' Event for watching certain properties of the workspace (filegrid-visibility for instance.)
    ''' </summary>
    Private Sub DataModelPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _workspace.PropertyChanged
        ' Only visibility changes are handled. Other workspace properties are ignored.
        If e.PropertyName = "FileInfoColumnVisibility" Then
            UpdateVisibility()
        End If
    End Sub

    ''' <summary>
    ''' The datatable
    ''' </summary>
    Public ReadOnly Property Table As DataTable
        Get
            Return _fileInfo
        End Get
    End Property
End Class
