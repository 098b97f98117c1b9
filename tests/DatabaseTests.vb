Imports System.Collections.Concurrent
Imports System.IO
Imports SolraVik.Data
Imports SolraVik.Data.Data
Imports SolraVik.Data.DataBase
Imports SolraVik.GUI
Imports Xunit

''' <summary>The folder database on folders of data files made by the data file tests' helpers.</summary>
Public Class DatabaseTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "dbt_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _maker As New DataFileTests()

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_dir, "a"))
        Directory.CreateDirectory(Path.Combine(_dir, "b"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _maker.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    Private Function Folder(name As String) As String
        Return Path.Combine(_dir, name)
    End Function

    ''' <summary>A segmented data file of n generated particles at folder\name.</summary>
    Private Function MakeFile(folderName As String, name As String, n As Integer) As String
        Dim df = _maker.NewDataFile(_maker.Preset(), n)
        Dim p = Path.Combine(Folder(folderName), name)
        _maker.SaveSegmented(p, df, _maker.MakeParticles(df, n))
        Return p
    End Function

    ''' <summary>Records the scanner's events with a copy of each row taken when it was raised.</summary>
    Private Class Recorder
        Public ReadOnly Events As New ConcurrentQueue(Of Tuple(Of String, Object))
        Public WithEvents Db As New DataBaseAll

        Private Shared Function Copy(r As DataRow) As Dictionary(Of String, Object)
            Return r.Table.Columns.Cast(Of DataColumn).ToDictionary(Function(c) c.ColumnName, Function(c) r(c))
        End Function
        Private Sub Added(rows As List(Of DataRow)) Handles Db.NewEntriesAdded
            For Each r In rows
                Events.Enqueue(Tuple.Create("added", CObj(Copy(r))))
            Next
        End Sub
        Private Sub Updated(r As DataRow) Handles Db.NewEntryUpdated
            Events.Enqueue(Tuple.Create("updated", CObj(Copy(r))))
        End Sub
        Private Sub Deleted(file As String) Handles Db.NewEntryDeleted
            Events.Enqueue(Tuple.Create("deleted", CObj(file)))
        End Sub
        Private Sub Failed(file As String, msg As String) Handles Db.NewEntryError
            Events.Enqueue(Tuple.Create("error", CObj(file)))
        End Sub

        Public Function Rows(kind As String, Optional fileName As String = Nothing) As List(Of Dictionary(Of String, Object))
            Return Events.Where(Function(e) e.Item1 = kind).Select(Function(e) CType(e.Item2, Dictionary(Of String, Object))).
                Where(Function(r) fileName Is Nothing OrElse CStr(r("File name")) = fileName).ToList()
        End Function

        ''' <summary>Polls up to 10 s for the condition.</summary>
        Public Function WaitFor(cond As Func(Of Boolean)) As Boolean
            Dim sw = Stopwatch.StartNew()
            While sw.ElapsedMilliseconds < 10000
                If cond() Then Return True
                Threading.Thread.Sleep(50)
            End While
            Return cond()
        End Function

        Public Function WaitForUpdate(fileName As String) As Dictionary(Of String, Object)
            Assert.True(WaitFor(Function() Rows("updated", fileName).Count > 0), "no update for " & fileName)
            Return Rows("updated", fileName).Last()
        End Function

        Public Sub Start(ParamArray folders As String())
            Db.UpdateSourceFolders(folders.ToList())
        End Sub
    End Class

    <Fact>
    Public Sub ScanOfTwoFoldersListsEachFileOnceWithItsColumns()
        MakeFile("a", "one.cyz", 3)
        MakeFile("a", "two.cyz", 4)
        MakeFile("b", "three.cyz", 5)
        Dim serial = _maker.Preset().SerialNumber
        Dim rec As New Recorder
        Using rec.Db
            rec.Start(Folder("a"), Folder("b"))
            For Each f In {"one.cyz", "two.cyz", "three.cyz"}
                Dim row = rec.WaitForUpdate(f)
                Assert.Single(rec.Rows("added", f))
                Assert.Equal(serial, row("Serial number"))
                Assert.Equal(New DateTime(2020, 5, 6, 7, 8, 9), row("Start"))
                Assert.Equal(CLng(If(f = "one.cyz", 3, If(f = "two.cyz", 4, 5))), row("Particles"))
                Assert.Equal("test", row("User remarks"))
            Next
            Assert.Equal(Folder("b"), rec.Rows("updated", "three.cyz").Single()("Folder path"))
            Assert.Equal(2, rec.Db.SourceFolders.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FileAddedChangedAndDeletedWhileScanningGiveTheirEvents()
        MakeFile("a", "one.cyz", 3)
        Dim rec As New Recorder
        Using rec.Db
            rec.Start(Folder("a"))
            rec.WaitForUpdate("one.cyz")

            Dim added = MakeFile("a", "new.cyz", 2)
            Assert.Equal(2L, rec.WaitForUpdate("new.cyz")("Particles"))
            Assert.Single(rec.Rows("added", "new.cyz"))

            Dim dfw As New DataFileWrapper(added, False)
            dfw.MeasurementSettings.UserRemarks = "changed"
            dfw.SaveToFile(added)
            Assert.True(rec.WaitFor(Function() rec.Rows("updated", "new.cyz").Any(Function(r) CStr(r("User remarks")) = "changed")))

            IO.File.Delete(added)
            Assert.True(rec.WaitFor(Function() rec.Events.Any(Function(e) e.Item1 = "deleted" AndAlso CStr(e.Item2) = added)))
        End Using
    End Sub

    <Fact>
    Public Sub CorruptFileGivesErrorAndTheScanGoesOn()
        IO.File.WriteAllBytes(Path.Combine(Folder("a"), "bad.cyz"), {0, 1, 2, 3, 4, 5, 6, 7})
        MakeFile("a", "good.cyz", 3)
        Dim rec As New Recorder
        Using rec.Db
            rec.Start(Folder("a"))
            Assert.Equal(3L, rec.WaitForUpdate("good.cyz")("Particles"))
            Assert.True(rec.WaitFor(Function() rec.Db.InitDone))
            ' One row read (the good file's) and one error; the error names the path of the unreadable
            ' file's added row, so the database pane marks that row instead of adding one with no path
            Assert.Equal({"good.cyz"}, rec.Rows("updated").Select(Function(r) CStr(r("File name"))))
            Dim bad = rec.Rows("added", "bad.cyz").Single()
            Assert.Equal({Path.Combine(CStr(bad("Folder path")), CStr(bad("File name")))}, rec.Events.Where(Function(e) e.Item1 = "error").Select(Function(e) CStr(e.Item2)))
        End Using
    End Sub

    <Fact>
    Public Sub SavedDatabaseIsReadAtTheNextStartInsteadOfRescanning()
        MakeFile("a", "one.cyz", 3)
        MakeFile("a", "two.cyz", 4)
        Dim first As New Recorder
        Using first.Db
            first.Start(Folder("a"))
            first.WaitForUpdate("one.cyz")
            first.WaitForUpdate("two.cyz")
            Assert.True(first.WaitFor(Function() first.Db.InitDone))
        End Using
        Assert.True(IO.File.Exists(Path.Combine(Folder("a"), "cyzDB.db")))

        Dim second As New Recorder
        Using second.Db
            second.Start(Folder("a"))
            Assert.True(second.WaitFor(Function() second.Db.InitDone))
            ' The rows come with what the first scan read from the files, and no file is read again
            Assert.Equal(4L, second.Rows("added", "two.cyz").Single()("Particles"))
            Assert.Equal("test", second.Rows("added", "one.cyz").Single()("User remarks"))
            Assert.Empty(second.Rows("updated"))
        End Using
    End Sub

    <Fact>
    Public Sub DatabaseOfAnOlderReleaseIsDroppedAndTheFilesRescanned()
        Dim file = MakeFile("a", "one.cyz", 3)
        ' A row that the current release would take as it is
        Dim old As New cyzDB(Folder("a"), "cyzDB.db")
        Dim row = old.getNewRow()
        row("File name") = "one.cyz"
        row("Date modified") = IO.File.GetLastWriteTime(file)
        row("Particles") = 99L
        old.AddFileRow(row)
        old.databaseRelease = New SolraVik.Serializing.Serializing.VersionTrackableClass(New Date(2015, 1, 1))
        old.writeToFolder()
        Dim rec As New Recorder
        Using rec.Db
            rec.Start(Folder("a"))
            Assert.Equal(3L, rec.WaitForUpdate("one.cyz")("Particles"))
        End Using
    End Sub

    <Fact>
    Public Sub PausedScannerHoldsChangesUntilResumed()
        Dim rec As New Recorder
        Using rec.Db
            rec.Start(Folder("a"))
            Assert.True(rec.WaitFor(Function() rec.Db.InitDone))
            Assert.True(Task.Run(Sub() rec.Db.pauseScanner()).Wait(5000))
            MakeFile("a", "late.cyz", 2)
            Threading.Thread.Sleep(1500)
            Assert.Empty(rec.Rows("added", "late.cyz"))
            rec.Db.resumeScanner()
            Assert.Equal(2L, rec.WaitForUpdate("late.cyz")("Particles"))
        End Using
    End Sub

    <Fact>
    Public Sub FolderDroppedAndAddedAgainWhilePausedStaysTracked()
        MakeFile("a", "one.cyz", 3)
        Dim rec As New Recorder
        Using rec.Db
            rec.Start(Folder("a"))
            rec.WaitForUpdate("one.cyz")
            Assert.True(Task.Run(Sub() rec.Db.pauseScanner()).Wait(5000))
            rec.Start()
            rec.Start(Folder("a"))
            rec.Db.resumeScanner()
            Assert.True(rec.WaitFor(Function() rec.Rows("added", "one.cyz").Count >= 2))
            Assert.Equal({Folder("a")}, rec.Db.SourceFolders)
        End Using
    End Sub

    <Fact>
    Public Sub ColumnsHoldWhatTheDatabaseViewShowsWithFormatsAndVisibility()
        Dim grid = cyzDB.GetAllFileColumns(cyzDB.modeEnum.cytoFileMode)
        Dim names = grid.Item1.Select(Function(c) c.ColumnName).ToList()
        For Each title In New DatabaseViewSettings(DatabaseViewSettings.initMode.db).ColumnTitles
            If title <> DatabaseViewSettings.OPENED_COLUMN_NAME Then Assert.Contains(title, names)
        Next
        Assert.Contains("Serial number", names)
        Assert.Equal(names.Count, names.Distinct().Count)
        Assert.Equal("0.00", grid.Item3("Concentration"))
        Assert.Equal("Measurement", grid.Item2("Start"))
        ' Block size is left out of the database grid only
        Assert.DoesNotContain("Block size", names)
        Dim info = cyzDB.GetAllFileColumns(cyzDB.modeEnum.advanced).Item1.Select(Function(c) c.ColumnName).ToList()
        Assert.Contains("Block size", info)
        Assert.Equal(info, cyzDB.GetAllFileColumns(cyzDB.modeEnum.ClassicView).Item1.Select(Function(c) c.ColumnName))
    End Sub

    <Fact>
    Public Sub SourceFoldersAreTheEnabledFoldersWithTheirVisibleSubfolders()
        Directory.CreateDirectory(Path.Combine(Folder("a"), "sub", "deeper"))
        Directory.CreateDirectory(Path.Combine(Folder("a"), ".hidden"))
        Dim folders As New DBFolders
        folders.List.Clear()
        folders.List.Add(New DBFolder(Folder("a") & Path.DirectorySeparatorChar))
        folders.List.Add(New DBFolder(Folder("b")) With {.DisableFolder = True})
        Dim result = folders.updateSourceFoldersAsync().Result
        Assert.Equal({Folder("a"), Path.Combine(Folder("a"), "sub"), Path.Combine(Folder("a"), "sub", "deeper")}.OrderBy(Function(s) s), result.OrderBy(Function(s) s))
        Assert.True(folders.folderAlreadyContained(Path.Combine(Folder("a"), "SUB").ToUpper()))
        Assert.False(folders.folderAlreadyContained(Folder("b")))
        ' The folder's counts take in the files of its visible subfolders
        IO.File.WriteAllText(Path.Combine(Folder("a"), "x.cyz"), "")
        IO.File.WriteAllText(Path.Combine(Folder("a"), "sub", "deeper", "y.cyz"), "")
        IO.File.WriteAllText(Path.Combine(Folder("a"), ".hidden", "z.cyz"), "")
        Assert.Empty(folders.List(0).initAsync().Result)
        Assert.Equal(2, folders.List(0).nFiles)
    End Sub
End Class
