' Keeps one "Files" table in a DataSet, with one row per data file in a source folder, keyed by
' file name. Its columns are a fixed set of file columns followed by the browsable properties of
' DataFileWrapper, MeasurementInfo, Measurement and SolraVikSetting, filtered per view mode by
' attributes. To add a file, a caller gets a blank row from getNewRow, fills it with ScanFile and
' stores it with AddFileRow; ScanFile asks getFilesCell for each column by its display name.
' loadExistingCyzDB merges a previously saved database into this one, adapting to changed columns,
' then updates the folder fields and drops rows whose files are gone.
Imports System.Xml.Serialization
Imports System.Data
Imports System.IO
Imports SolraVik.Data
Imports Utils.Excel
Imports SolraVik.MeasurementSettings
Imports log4net
Imports System.ComponentModel
Imports SolraVik.CytoSettings
Imports SolraVik.Data.DataBase.Attributes

'''' <summary>
'''' Holds information about a list of files in the DB
'''' </summary>
Namespace Data.DataBase
    <Serializable>
    Public Class cyzDB
        Inherits CytoDB
        ''' <summary>
        ''' Marked NonSerialized and Shared, so the logger is not written out when the database
        ''' object is serialized.
        ''' </summary>
        <NonSerialized> Private Shared _log As ILog = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

        '''' <summary>
        '''' Constructor for the cyzDB class, which holds information about a list of .cyz files
        '''' </summary>
        '''' <param name="sourcefolder">Path to the folder to be loaded in DB</param>
        '''' <param name="dbName">Name of the database</param>
        '''' <remarks></remarks>
        Sub New(sourcefolder As String, dbName As String)
            MyBase.New(sourcefolder)
            ' The database file name is kept apart from the source folder passed to the base
            ' class.
            _dbFilename = dbName
        End Sub

        ''' <summary>
        ''' this is specific for changes in DB and should stay here.
        ''' </summary>
        ''' <param name="otherDS"></param>
        Private Sub LoadDataSetValuesFromOtherDataSet(otherDS As DataSet)
            ' When both tables have the same column names in any order, the loaded table replaces
            ' ours whole; otherwise each loaded row is copied into our current structure through
            ' the columns the two tables share.
            If HaveSameColumns(_dataset.Tables("Files"), otherDS.Tables("Files")) Then
                'simply assume datasets are  the same without checking all properties etc
                Dim newDT As DataTable = otherDS.Tables("Files")
                ' A DataTable can belong to only one DataSet, so it must leave otherDS before it
                ' is added here. Our own "Files" table is removed first so the added table's name
                ' does not clash.
                _dataset.Tables.Remove("Files")
                otherDS.Tables.Remove("Files")
                _dataset.Tables.Add(newDT)
            Else
                'just move all existing rows
                'find all intersectiong columns
                CopyTableRows(_dataset.Tables("Files"), otherDS.Tables("Files"))
            End If
        End Sub

        Private Function HaveSameColumns(tbl1 As DataTable, tbl2 As DataTable) As Boolean
            ' Stays True only when every sorted name pair matches; two tables with no columns also
            ' count as the same.
            HaveSameColumns = True
            ' The count check also keeps the index loop below within the bounds of namesListTbl2.
            If tbl1.Columns.Count <> tbl2.Columns.Count Then
                Return False
            End If

            'just check everything in case columns have changes names etc, sort the columnnames and check them
            Dim namesListTbl1 As New List(Of String)
            For Each column As DataColumn In tbl1.Columns
                namesListTbl1.Add(column.ColumnName)
            Next

            Dim namesListTbl2 As New List(Of String)
            For Each column As DataColumn In tbl2.Columns
                namesListTbl2.Add(column.ColumnName)
            Next

            ' Sorting makes the check ignore order: columns {"B","A"} and {"A","B"} both become
            ' {"A","B"} and match.
            namesListTbl1.Sort()
            namesListTbl2.Sort()

            For i = 0 To namesListTbl1.Count - 1
                If namesListTbl1(i) <> namesListTbl2(i) Then
                    Return False
                End If
            Next
        End Function

        Private Function IntersectedColumnNames(dest As DataTable, src As DataTable) As List(Of String)
            Dim names1 As New List(Of String)
            Dim names2 As New List(Of String)
            For Each column As DataColumn In dest.Columns
                names1.Add(column.ColumnName)
            Next
            For Each column As DataColumn In src.Columns
                names2.Add(column.ColumnName)
            Next
            ' Intersect keeps dest's column order and drops columns found in only one table, so
            ' columns new in dest stay unfilled and columns dropped from src are lost.
            Return names1.Intersect(names2).ToList
        End Function

        Private Sub CopyTableRows(dest As DataTable, src As DataTable)
            Dim commonColumns As List(Of String) = IntersectedColumnNames(dest, src)
            For Each objRowSrc In src.Rows
                Dim newRow As DataRow = dest.NewRow
                For Each name As String In commonColumns
                    ' Null source values are skipped, so the new row keeps that column's default.
                    ' A type mismatch between same-named columns is left to the DataRow
                    ' assignment, which converts the value or throws.
                    If Not objRowSrc.IsNull(name) Then
                        newRow(name) = objRowSrc(name)
                    End If
                Next
                ' Rows.Add applies dest's constraints, so a row whose "File name" already exists
                ' in dest, or is missing, raises an exception.
                dest.Rows.Add(newRow)
            Next
        End Sub

        ''' <summary>
        ''' Needs a saved database for sourceFolder; DirectCast throws if the loaded object is not a
        ''' cyzDB.
        ''' </summary>
        Public Sub loadExistingCyzDB()
            'load whatever exists in the CYZ DB directory and add what was not yet there
            Dim loadedDB As cyzDB = DirectCast(loadDBfromFile(sourceFolder), cyzDB)
            LoadDataSetValuesFromOtherDataSet(loadedDB.data)

            ' Holds rows whose files no longer exist on disk. They are removed after the loop
            ' because changing a row collection while For Each walks it throws.
            Dim filesInDB As New List(Of DataRow)
            For Each fileRow As Object In _dataset.Tables("Files").Rows
                ' The folder fields are rewritten from the current sourceFolder, so rows show the
                ' folder's present location even if the saved values differ.
                fileRow.item("Folder") = Path.GetFileName(sourceFolder)
                fileRow.item("Folder path") = sourceFolder
                ' Existence is checked by file name inside sourceFolder only, which assumes every
                ' file in the database sits directly in that folder.
                If Not System.IO.File.Exists(Path.Combine(sourceFolder, CStr(fileRow.item("File name")))) Then
                    filesInDB.Add(fileRow)
                End If
            Next
            For Each file As DataRow In filesInDB
                _dataset.Tables("Files").Rows.Remove(file)
            Next
        End Sub

        ''' <summary>
        ''' Returns a list of DataColumns that belong to a File. This can be used for both the DB control and the File overview control
        ''' </summary>
        ''' <param name="mode">DB mode, required to order the columns</param>
        ''' <returns>List of datacolumns that for both DB and files overview</returns>
        Public Overloads Shared Function GetAllFileColumns(ByVal mode As modeEnum) As Tuple(Of List(Of DataColumn), Dictionary(Of String, String), Dictionary(Of String, String))
            'collect the columns, a dictionary for category and one for format
            Dim dtCategory As New Dictionary(Of String, String)
            Dim dtFormat As New Dictionary(Of String, String)
            Dim dcList As New List(Of DataColumn)
            ' The tuple shares the same list and dictionaries, so processProperties adds straight
            ' into them; the tuple returned at the end holds these same filled objects.
            Dim t As New Tuple(Of List(Of DataColumn), Dictionary(Of String, String), Dictionary(Of String, String))(dcList, dtCategory, dtFormat)

            'additional properties that are not in the structure itself
            dcList.Add(New DataColumn("File name", GetType(String)))
            dtCategory.Add(dcList.Last.ColumnName, "File")
            dcList.Add(New DataColumn("Date modified", GetType(DateTime)))
            dtCategory.Add(dcList.Last.ColumnName, "File")
            ' "g" is the general short date and time format. Only some columns get a format entry,
            ' so callers must expect missing keys.
            dtFormat.Add(dcList.Last.ColumnName, "g")
            dcList.Add(New DataColumn("Date created", GetType(DateTime)))
            dtCategory.Add(dcList.Last.ColumnName, "File")
            dtFormat.Add(dcList.Last.ColumnName, "g")
            dcList.Add(New DataColumn("Last accessed", GetType(DateTime)))
            dtCategory.Add(dcList.Last.ColumnName, "File")
            dcList.Add(New DataColumn("File size", GetType(Double)))
            dtCategory.Add(dcList.Last.ColumnName, "File")
            ' A custom numeric format: a whole number followed by an escaped space and " MB", for
            ' example 2.5 shows as "3 MB".
            dtFormat.Add(dcList.Last.ColumnName, "#0 \ MB")

            dcList.Add(New DataColumn("Folder", GetType(String)))
            dtCategory.Add(dcList.Last.ColumnName, "File")
            dcList.Add(New DataColumn("Folder path", GetType(String)))
            dtCategory.Add(dcList.Last.ColumnName, "File")

            ' The column order is the fixed file columns, then DataFileWrapper, MeasurementInfo,
            ' Measurement and SolraVikSetting properties. Dictionary.Add throws if a display name
            ' appears twice across these classes or matches a fixed column.
            processProperties(TypeDescriptor.GetProperties(GetType(DataFileWrapper)), mode, t)
            processProperties(TypeDescriptor.GetProperties(GetType(MeasurementInfo)), mode, t)
            processProperties(TypeDescriptor.GetProperties(GetType(SolraVik.MeasurementSettings.Measurement)), mode, t)
            processProperties(TypeDescriptor.GetProperties(GetType(SolraVik.CytoSettings.SolraVikSetting)), mode, t)

            Return New Tuple(Of List(Of DataColumn), Dictionary(Of String, String), Dictionary(Of String, String))(dcList, dtCategory, dtFormat)
        End Function

        Private Shared Sub processProperties(pdc As PropertyDescriptorCollection, mode As modeEnum, t As Tuple(Of List(Of DataColumn), Dictionary(Of String, String), Dictionary(Of String, String)))
            Dim dcList As List(Of DataColumn) = t.Item1
            Dim dtCategory As Dictionary(Of String, String) = t.Item2
            Dim dtFormat As Dictionary(Of String, String) = t.Item3

            ''We want to add all properties of our classes
            For Each pd As PropertyDescriptor In pdc
                ' Non-browsable properties never become columns, whatever the mode.
                If pd.IsBrowsable = True Then 'Only Browsable properties appear in the PropertyGrid
                    'How to check for InvisibleInDBControl? Otherwise you want to past this property in your DB to operate on it
                    Dim visible As Boolean = True
                    For Each a In pd.Attributes
                        ' Only the attribute for the current mode counts, and the loop stops at
                        ' the first one found. The type test is exact, so subclasses of these
                        ' attributes are not recognised.
                        If mode = modeEnum.dbctrl AndAlso a.GetType Is GetType(DataBase.Attributes.InVisibleInDBControlAttribute) Then
                            If (DirectCast(a, DataBase.Attributes.InVisibleInDBControlAttribute).invisible) Then
                                visible = False
                            End If
                            Exit For
                        ElseIf mode = modeEnum.filectrl AndAlso a.GetType Is GetType(DataBase.Attributes.InVisibleInFileOverviewControlAttribute) Then
                            If (DirectCast(a, DataBase.Attributes.InVisibleInFileOverviewControlAttribute).invisible) Then
                                visible = False
                            End If
                            Exit For
                        End If
                    Next

                    If visible Then
                        ' The column is named by the property's display name, not its code name;
                        ' getFilesCell later finds values by this same display name.
                        dcList.Add(New DataColumn(pd.DisplayName, pd.PropertyType))
                        dtCategory.Add(pd.DisplayName, pd.Category)

                        For Each a In pd.Attributes
                            ' Only the first FormatAttribute on a property is used.
                            If a.GetType Is GetType(DataBase.Attributes.FormatAttribute) Then
                                Dim format As FormatAttribute = DirectCast(a, FormatAttribute)
                                dtFormat.Add(pd.DisplayName, format.Format)
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next


        End Sub

        ''' <summary>
        ''' The stored table is always built with the DB-control column set. Making "File name" the
        ''' primary key means it must be unique and non-null in every row.
        ''' </summary>
        Protected Overrides Sub defineDataStructure()
            _dataset = New DataSet("SolraVik Files")
            _dataset.Tables.Add("Files")

            Dim test = GetAllFileColumns(modeEnum.dbctrl)
            _dataset.Tables("Files").Columns.AddRange(test.Item1.ToArray)
            _dataset.Tables("Files").PrimaryKey = {_dataset.Tables("Files").Columns.Item("File name")}
        End Sub

        ''' <summary>
        ''' The aliases share values: cytoFileMode equals dbctrl, and advanced and ClassicView equal
        ''' filectrl, so processProperties treats each alias exactly like its base mode.
        ''' </summary>
        Public Enum modeEnum
            dbctrl
            filectrl
            cytoFileMode = dbctrl
            advanced = filectrl
            ClassicView = filectrl
        End Enum

        Public Sub RemoveRow(fileName As String)
            ' The comparison is late-bound on each row's "File name" value. SingleOrDefault gives
            ' Nothing when no row matches, which makes removing an absent file do nothing; the
            ' primary key rules out more than one match.
            Dim rowToDeleteOrNothingIfItDoesNotExist = (From file In _dataset.Tables("Files").Rows Select file Where file.Item("File name") = fileName).SingleOrDefault
            If rowToDeleteOrNothingIfItDoesNotExist IsNot Nothing Then
                _dataset.Tables("Files").Rows.Remove(rowToDeleteOrNothingIfItDoesNotExist)
            End If
        End Sub

        Public Function GetFileRow(fileName As String) As DataRow
            ' Gives Nothing when no row has this file name.
            Return (From file In _dataset.Tables("Files").Rows Select file Where file.Item("File name") = fileName).SingleOrDefault
        End Function


        ''' <summary>
        ''' List of all DB columns names
        ''' </summary>
        ''' <returns></returns>
        Public Function getAllFilesColumnHeaders() As List(Of String)
            ' The names follow the current table's column order, which after loadExistingCyzDB can
            ' be the saved table's order.
            getAllFilesColumnHeaders = New List(Of String)
            For Each column As DataColumn In _dataset.Tables("Files").Columns
                getAllFilesColumnHeaders.Add(column.ColumnName)
            Next
        End Function

        Public Overloads Shared Function getFilesCell(ByVal file As FileInfo, dfw As DataFileWrapper, ByVal columnName As String) As Object
            Select Case columnName
                Case "File name"
                    Return file.Name
                Case "Machine"
                    Return dfw.CytoSettings.name

                ' This is the measurement start read from the file's contents, not the file
                ' system's creation time.
                Case "Date created"
                    Dim mi As MeasurementInfo = dfw.MeasurementInfo
                    Return mi.MeasurementStart
                Case "Date modified"
                    Return file.LastWriteTime
                Case "Last accessed"
                    Return file.LastAccessTime
                Case "Folder path"
                    Return file.DirectoryName
                Case "Folder"
                    Dim filepath As String = file.DirectoryName
                    Dim folderInfoLocal As New DirectoryInfo(filepath)
                    Return folderInfoLocal.Name
                Case "File size"
                    ' Bytes are turned into megabytes by dividing by 1,000,000; for example
                    ' 2,500,000 bytes gives 2.5.
                    Return CDbl(file.Length) / 1000000.0
                Case "Uploaded"
                    ' Always False for a scanned file.
                    Return False
                Case Else
                    'Check if other, enumerated properties exist in any class
                    For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(SolraVik.MeasurementSettings.Measurement))

                        If pd.DisplayName = columnName Then
                            Return pd.GetValue(dfw.MeasurementSettings)
                        End If
                    Next

                    For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(SolraVik.CytoSettings.SolraVikSetting))
                        If pd.DisplayName = columnName Then
                            Return pd.GetValue(dfw.CytoSettings)
                        End If
                    Next

                    For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(MeasurementInfo))
                        If pd.DisplayName = columnName Then
                            Return pd.GetValue(dfw.MeasurementInfo)
                        End If
                    Next
                    For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(GetType(DataFileWrapper))
                        If pd.DisplayName = columnName Then
                            Return pd.GetValue(dfw)
                        End If
                    Next


            End Select
            ' An unmatched column name gives DBNull.Value, so that cell of the row becomes null.
            Return DBNull.Value
        End Function

        Public Function getNewRow() As DataRow
            Return _dataset.Tables("Files").NewRow()
        End Function

        Public Sub ScanFile(fullPath As String, row As DataRow)

            Dim filename = Path.GetFileName(fullPath)
            Dim filepath = Path.GetDirectoryName(fullPath)

            'Note: this is the bottleneck for acces time, can take up to 1 sec to read the nrParams section of the cyz file. There are sections that can not be found now.
            '
            Dim file As DataFileWrapper
            Try
                ' An IOException, for example while another process still holds the file, gets one
                ' retry after 300 ms; a second failure is passed on to the caller.
                file = New DataFileWrapper(fullPath, False)
            Catch ex As IOException
                System.Threading.Thread.Sleep(300)
                file = New DataFileWrapper(fullPath, False)
            End Try

            Dim scannedFileInfo As New FileInfo(fullPath)
            ' Every column of the current table is filled. The row is not added here; the caller
            ' passes a row from getNewRow and then calls AddFileRow.
            For Each columnToScan As DataColumn In _dataset.Tables("Files").Columns

                row(columnToScan.ColumnName) = getFilesCell(scannedFileInfo, file, columnToScan.ColumnName)

            Next
        End Sub

        Public Sub AddFileRow(row As DataRow)
            ' Adding a row whose "File name" is already present throws because of the primary key.
            _dataset.Tables("Files").Rows.Add(row)
        End Sub

        Public ReadOnly Property totalSize As Double
            Get
                ' Sums "File size", which is in megabytes, over all rows; an empty table gives 0.
                totalSize = 0
                For Each file As DataRow In data.Tables("Files").Rows
                    totalSize += file.Item("File size")
                Next
            End Get
        End Property

        Public Overrides Function ToString() As String
            ' Shows the object as its source folder path, for example in lists.
            Return _sourceFolder
        End Function

    End Class


End Namespace
