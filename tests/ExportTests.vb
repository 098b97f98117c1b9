Imports System.IO
Imports System.Threading
Imports SolraVik
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.MeasurementSettings
Imports Xunit

''' <summary>Export of data files of six generated particles (IDs 100..105, growing pulses, 102 imaged) per set.</summary>
Public Class ExportTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "exp_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _out As String = Path.Combine(_dir, "out")
    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galdera_SerNr)

    Public Sub New()
        Directory.CreateDirectory(_out)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>A data file of six particles; segmented, else the old layout (images in df.Images).</summary>
    Private Function MakeFile(name As String, Optional segmented As Boolean = True, Optional clusters As Cluster() = Nothing) As String
        Dim df = _files.NewDataFile(_cs, 6)
        df.Sets = clusters
        Dim particles = _files.MakeParticles(df, 6)
        Dim file = Path.Combine(_dir, name & ".cyz")
        If segmented Then
            _files.SaveSegmented(file, df, particles, 0.5)
        Else
            df.MeasurementSettings.SegmentedDatafile = False
            df.Data = DataWrapperFunctions.createMultiPlexedData(particles, _cs)
            Serializing.Serializing.SaveToFile(file, df)
        End If
        Return file
    End Function

    ''' <summary>The default set and "big": channel 1 maximum above that of particle 102 (IDs 103..105).</summary>
    Private Function MakeSets(dfw As DataFileWrapper) As SetsList
        Dim axis As New SingleAxis(_cs.ChannelList(1), ChannelData.ParameterSelector.Maximum, _cs)
        Dim big As New gateBasedSet("big", Color.Red, dfw)
        big.addGate(New RangeGate(axis, MaxOf(dfw, 2) + 0.001, MaxOf(dfw, 5) + 1))
        Return New SetsList From {New DefaultSet(dfw, Color.Gray, 0, True), big}
    End Function

    Private Shared Function MaxOf(dfw As DataFileWrapper, i As Integer) As Single
        Return dfw.SplittedParticles(i).ChannelData(1)(ChannelData.ParameterSelector.Maximum)
    End Function

    ''' <summary>Listmode: particle ID, channel 1 total and maximum.</summary>
    Private Function Settings(ParamArray sets As String()) As ExportSettings
        Return New ExportSettings With {.OutputDirectory = _out, .SelectedSets = sets,
            .SelectedListmodeChannels = {_cs.ChannelList(1).Description}, .SelectedListmodeParameters = {"Maximum", "Total"}}
    End Function

    Private Function OutFile(pattern As String) As String
        Return Directory.GetFiles(_out, pattern).Single()
    End Function

    <Fact>
    Public Sub ListmodeAndStatisticsPerSetToCsvFcsAndMat()
        Dim src = MakeFile("lm")
        Dim dfw As New DataFileWrapper(src, False)
        Dim es = Settings(DefaultSet.DefaultName, "big")
        es.ListmodeExport = True : es.ListMode_csv = True : es.ListMode_fcs = True : es.ListMode_mat = True
        es.MeansPerSetPerFile = True : es.MeansPerSetPerFile_outputfile = "stats.csv"
        es.SelectedStatisticsChannels = es.SelectedListmodeChannels : es.SelectedStatisticsParameters = {"Maximum"}
        Using stats = DataExporter.CreateMeanValuesPersetCsvExporter(es)
            Call New DataExporter(dfw, es).export(stats, CancellationToken.None, src, dfw, MakeSets(dfw))
        End Using
        Dim ch = _cs.ChannelList(1).ToString()
        Dim p0 = dfw.SplittedParticles(0)

        Dim csv = File.ReadAllLines(OutFile("lm_big_Listmode.csv"))
        Assert.Equal($"Particle ID,{ch} Total,{ch} Maximum", csv(0))
        Assert.Equal({"103", "104", "105"}, csv.Skip(1).Select(Function(l) l.Split(","c)(0)))
        Assert.Equal(7, File.ReadAllLines(OutFile("lm_Default*_Listmode.csv")).Length)

        Dim statRows = File.ReadAllLines(Path.Combine(_out, "stats.csv")).Select(Function(l) l.Split(","c)).ToArray()
        Assert.Equal({"Filename", "Set", "Count", "Concentration", $"Mean {ch} Maximum"}, statRows(0))
        Assert.Equal({"lm.cyz", "big", "3"}, statRows(2).Take(3))
        Dim mean = (MaxOf(dfw, 3) + MaxOf(dfw, 4) + MaxOf(dfw, 5)) / 3
        Assert.Equal(mean, Double.Parse(statRows(2)(4), Globalization.CultureInfo.InvariantCulture), mean * 0.001)

        ' FCS: the header's offsets point at TEXT (starts with its delimiter) and DATA (all events)
        Dim fcs As Byte() = Nothing, off As Integer() = Nothing
        Dim kw = ReadFcs(OutFile("lm_big_Listmode.fcs"), fcs, off)
        Assert.Equal("3", kw("$PAR"))
        Assert.Equal("3", kw("$TOT"))
        Assert.Equal("Particle ID", kw("$P1N"))
        Assert.Equal($"{ch} Maximum", kw("$P3N"))
        Assert.Equal(3 * 3 * 4, off(3) - off(2) + 1)
        Dim p3 = dfw.SplittedParticles(3)
        Dim first = Enumerable.Range(0, 3).Select(Function(i) BitConverter.ToSingle(fcs, off(2) + 4 * i)).ToArray()
        Assert.Equal({103.0F, p3.ChannelData(1)(ChannelData.ParameterSelector.Total), p3.ChannelData(1)(ChannelData.ParameterSelector.Maximum)}, first)

        ' MAT: level 5, the column headers and the particle matrix (6 rows, 3 columns, column major)
        Dim mats = ReadMat(OutFile("lm_Default*_Listmode.mat"))
        Assert.Equal({"ColumnHeaders", "ListmodeData"}, mats.Select(Function(m) m.Name))
        Dim lm = mats(1)
        Assert.Equal(7, lm.ClassId) ' mxSINGLE
        Assert.Equal({6, 3}, lm.Dims)
        Assert.Equal(100.0F, BitConverter.ToSingle(lm.Data, 0))
        Assert.Equal(105.0F, BitConverter.ToSingle(lm.Data, 4 * 5))
        Assert.Equal(p0.ChannelData(1)(ChannelData.ParameterSelector.Maximum), BitConverter.ToSingle(lm.Data, 4 * 12))
    End Sub

    <Theory>
    <InlineData(ExportSettings.ChannelExportMode.smoothed)>
    <InlineData(ExportSettings.ChannelExportMode.rawBytes)>
    Public Sub PulseShapesOfASetToCsvAndMat(mode As ExportSettings.ChannelExportMode)
        Dim src = MakeFile("ps")
        Dim dfw As New DataFileWrapper(src, False)
        Dim es = Settings("big")
        es.RawPulseShapes_csv = True : es.RawPulseShapes_mat = True : es.Smoothing = mode
        Call New DataExporter(dfw, es).export(Nothing, CancellationToken.None, src, dfw, MakeSets(dfw))

        ' Per particle one row per sample (ID, then every channel), then two rows of zeros
        Dim parts = dfw.SplittedParticles.Skip(3).ToArray()
        Dim nCh = parts(0).ChannelData.Length
        Dim rows = File.ReadAllLines(OutFile("ps_big_Pulses*.csv")).Skip(1).Select(Function(l) l.Split(","c)).ToArray()
        Assert.Equal(parts.Sum(Function(p) p.ChannelData(0).Data.Length + 2), rows.Length)
        Assert.All(rows, Sub(r) Assert.Equal(nCh + 1, r.Length))
        Dim sample = If(mode = ExportSettings.ChannelExportMode.rawBytes,
                        CSng(CType(parts(0).ChannelData(1), ChannelData_Hardware).Data_Raw(0)), parts(0).ChannelData(1).Data(0))
        Assert.Equal({"103", sample.ToString("G4", Globalization.CultureInfo.InvariantCulture)}, rows(0).Take(2))
        Dim mat = ReadMat(OutFile("ps_big_Pulses*.mat"))(1)
        Assert.Equal({rows.Length, nCh + 1}, mat.Dims)
        Assert.Equal(sample, BitConverter.ToSingle(mat.Data, 4 * rows.Length))
    End Sub

    <Theory>
    <InlineData(True, False)>
    <InlineData(False, False)>
    <InlineData(True, True)>
    <InlineData(False, True)>
    Public Sub ReducedCyzOfASetOpensWithOnlyItsParticles(segmented As Boolean, withClusters As Boolean)
        Dim src = MakeFile("red", segmented, If(withClusters, {New Cluster(1, {0, 4, 5}, 0)}, Nothing))
        Dim dfw As New DataFileWrapper(src, False)
        Dim es = Settings("big")
        es.CYZFile = True
        Call New DataExporter(dfw, es).export(Nothing, CancellationToken.None, src, dfw, MakeSets(dfw))

        Dim reduced As New DataFileWrapper(OutFile("red_big.cyz"), False)
        Assert.Equal({103, 104, 105}, reduced.SplittedParticles.Select(Function(p) p.ID))
        Assert.Equal(dfw.SplittedParticles.Skip(3).Select(Function(p) p.TimeOfArrivalRelative), reduced.SplittedParticles.Select(Function(p) p.TimeOfArrivalRelative))
        Assert.Equal(dfw.SplittedParticles(4).getMultiPlexedByteData(), reduced.SplittedParticles(1).getMultiPlexedByteData())
        Assert.True(reduced.rawDataFile.ReductionInfo.WasReduced)
        Assert.Equal(6, reduced.rawDataFile.ReductionInfo.OriginalNumber)
        Assert.Equal(3, reduced.MeasurementInfo.NumberofSavedParticles)
        ' The source's clusters index its own particles: they are not carried into the subset
        Assert.True(reduced.rawDataFile.Sets Is Nothing OrElse reduced.rawDataFile.Sets.Length = 0)
    End Sub

    <Fact>
    Public Sub BatchExportOfSeveralFilesReportsTheFailingOne()
        Dim files = {MakeFile("b1"), MakeFile("b2"), Path.Combine(_dir, "missing.cyz")}.ToList()
        Dim es = Settings("big")
        es.ListmodeExport = True : es.ListMode_csv = True
        es.MeansPerSetPerFile = True : es.MeansPerSetPerFile_outputfile = "stats.csv"
        Dim exporter As New MultipleCyzFileExporter(es, 2)
        Dim report = exporter.export(CancellationToken.None, files, MakeSets(New DataFileWrapper(files(0), False)))

        Assert.Equal({files(2)}, report.errorFiles)
        Assert.IsType(Of FileNotFoundException)(report.errors.Single())
        Assert.Equal(1.0, exporter.Progress)
        For Each f In {"b1", "b2"}
            Assert.Equal(4, File.ReadAllLines(OutFile(f & "_big_Listmode.csv")).Length)
        Next
        Dim stats = File.ReadAllLines(Path.Combine(_out, "stats.csv")).Skip(1).Select(Function(l) l.Split(","c)(0) & " " & l.Split(","c)(2))
        Assert.Equal({"b1.cyz 3", "b2.cyz 3"}, stats.OrderBy(Function(x) x))
    End Sub

    <Fact>
    Public Sub DatabaseExportDialogsListmodeCsvRunsTheBatch()
        Dim files = {MakeFile("d1"), MakeFile("d2")}.ToList()
        Dim sets = MakeSets(New DataFileWrapper(files(0), False))
        Dim es As ExportSettings
        Using dlg As New SolraVik.GUI.dlgDBExportNew(New ExportSettings, _cs.ChannelList, 2, sets, _cs, 2, ",", ".", "", True)
            dlg.Show()
            Dim find = Function(name As String) dlg.Controls.Find(name, True).Single()
            find("tbOutputDirectory").Text = _out
            CType(find("clbExports"), Windows.Forms.CheckedListBox).SetItemChecked(1, True) ' Listmode parameters (CSV)
            CType(find("clbSets"), Windows.Forms.CheckedListBox).SetItemChecked(1, True) ' big
            CType(find("OK_Button"), Windows.Forms.Button).PerformClick()
            es = dlg.ExportSettings
        End Using
        ' The database pane exports only while Progress < 1
        Dim exporter As New MultipleCyzFileExporter(es, 2)
        Assert.True(exporter.Progress < 1)
        Assert.Empty(exporter.export(CancellationToken.None, files, sets).errors)
        Assert.Equal(1.0, exporter.Progress)
        Assert.Equal(4, File.ReadAllLines(OutFile("d2_big_Listmode.csv")).Length)
    End Sub

    <Fact>
    Public Sub QueuedExportFinishesAQueueAndCancels()
        Dim es = Settings("big")
        es.ListmodeExport = True : es.ListMode_csv = True
        Dim dfws = {New DataFileWrapper(MakeFile("q1"), False), New DataFileWrapper(MakeFile("q2"), False)}
        Dim sets = MakeSets(dfws(0))
        Dim done As New Concurrent.BlockingCollection(Of String)
        Dim queue As New QueuedDataExporter(es, 1)
        AddHandler queue.FileCompleted, Sub(f, err) done.Add(Path.GetFileName(f) & ":" & err)
        For Each d In dfws
            queue.Export(d, sets)
        Next
        Dim msg As String = Nothing
        For Each expected In {"q1.cyz:", "q2.cyz:"}
            Assert.True(done.TryTake(msg, 30000))
            Assert.Equal(expected, msg)
        Next
        Assert.Equal(2, queue.NumberOfFilesCompleted)
        queue.FinishExport()
        Assert.Equal(4, File.ReadAllLines(OutFile("q2_big_Listmode.csv")).Length)

        ' Cancelled: reported so; the export stops after the first particle (not in the set): header only
        Dim cancelled As New QueuedDataExporter(es, 1)
        AddHandler cancelled.FileCompleted, Sub(f, err) done.Add(Path.GetFileName(f) & ":" & err)
        cancelled.Cancel()
        File.Delete(OutFile("q1_big_Listmode.csv"))
        cancelled.Export(dfws(0), sets)
        Assert.True(done.TryTake(msg, 30000))
        Assert.Equal("q1.cyz:Cancelled", msg)
        Assert.Single(File.ReadAllLines(OutFile("q1_big_Listmode.csv")))
    End Sub

    <Fact>
    Public Sub OverviewImageOfTheImagedParticles()
        Dim src = MakeFile("ov")
        Dim dfw As New DataFileWrapper(src, False)
        Dim es = Settings(DefaultSet.DefaultName)
        es.OverViewImageGenerate = True
        Dim ip = dfw.SplittedParticlesWithImages.Single()
        Dim cropped = ip.ProcessedImage
        Assert.Equal(CytoImage.CropResultEnum.CropOK, ip.ImageHandling.CropResult) ' so it goes into the overview
        Try
            Call New DataExporter(dfw, es).export(Nothing, CancellationToken.None, src, dfw, MakeSets(dfw))
        Catch ex As FileNotFoundException When Type.GetType("Mono.Runtime") IsNot Nothing AndAlso ex.Message.Contains("PresentationCore")
            Return ' Mono has no WPF imaging, which UImage.SaveToDisk writes the composed image with
        End Try
        Using img As New Bitmap(OutFile("ov_Default*_Overview.png"))
            Assert.Equal(cropped.Size, img.Size)
            Assert.Equal(Color.White.ToArgb(), img.GetPixel(img.Width \ 2, img.Height \ 2).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ListmodeWithNoChannelsOrParametersChosenExportsAllValues()
        Dim src = MakeFile("all")
        Dim dfw As New DataFileWrapper(src, False)
        Dim es = Settings("big")
        es.SelectedListmodeChannels = {} : es.SelectedListmodeParameters = {}
        es.ListmodeExport = True : es.ListMode_csv = True
        Call New DataExporter(dfw, es).export(Nothing, CancellationToken.None, src, dfw, MakeSets(dfw))

        Dim csv = File.ReadAllLines(OutFile("all_big_Listmode.csv")).Select(Function(l) l.Split(","c)).ToArray()
        Dim ch = _cs.ChannelList(1).ToString()
        Assert.Contains($"{ch} Total", csv(0))
        Assert.Contains($"{ch} Maximum", csv(0))
        Assert.Contains("Arrival Time", csv(0))
        Assert.Equal(4, csv.Length)
        Assert.All(csv, Sub(r) Assert.Equal(csv(0).Length, r.Length))
    End Sub

    <Fact>
    Public Sub MatlabRgbArrayOfANarrowImageHoldsEachPixel()
        Using bmp As New Bitmap(2, 1, Imaging.PixelFormat.Format24bppRgb)
            bmp.SetPixel(0, 0, Color.FromArgb(10, 20, 30))
            bmp.SetPixel(1, 0, Color.FromArgb(40, 50, 60))
            Dim rgb = Interfaces.MatlabInterface.getRGBArrayFromImage(bmp)
            ' Three bytes a pixel, in GDI+ order: blue, green, red
            Assert.Equal(3, rgb.GetLength(2))
            Assert.Equal({30, 20, 10, 60, 50, 40}, {rgb(0, 0, 0), rgb(0, 0, 1), rgb(0, 0, 2), rgb(0, 1, 0), rgb(0, 1, 1), rgb(0, 1, 2)}.Select(Function(b) CInt(b)))
        End Using
    End Sub

    <Fact>
    Public Sub UnknownSelectedSetStopsTheExport()
        Dim src = MakeFile("un")
        Dim dfw As New DataFileWrapper(src, False)
        Dim es = Settings("big", "nope")
        es.ListmodeExport = True : es.ListMode_csv = True
        Dim ex = Assert.Throws(Of Exception)(Sub() Call New DataExporter(dfw, es).export(Nothing, CancellationToken.None, src, dfw, MakeSets(dfw)))
        Assert.Equal("No definition found for set 'nope'", ex.Message)
    End Sub

    <Fact>
    Public Sub MatlabBridgeGivesParametersAndSavesClusters()
        Dim src = MakeFile("ml", segmented:=False)
        Dim ml As New Interfaces.MatlabInterface(src)
        Dim dfw As New DataFileWrapper(src, False)
        Dim m = ml.GetAllParametersForChannel(1)
        Assert.Equal({6, ChannelData.ParameterNames.Length}, {m.GetLength(0), m.GetLength(1)})
        Assert.Equal(MaxOf(dfw, 4), m(4, ChannelData.ParameterSelector.Maximum))

        Dim out = Path.Combine(_out, "ml_clusters.cyz")
        ml.saveClustersInDataFile2(New List(Of Integer) From {1, 1, 2, 2, 2, 1}, out)
        Dim back As New DataFileWrapper(out, False)
        Assert.Equal(6, back.SplittedParticles.Length)
        Assert.Equal({New Integer() {0, 1, 5}, New Integer() {2, 3, 4}}, back.rawDataFile.Sets.Select(Function(c) c.ParticleIndices))
    End Sub

    ''' <summary>
    ''' The keywords of an FCS file; checks that the header's offsets point at the TEXT segment (from its
    ''' delimiter on) and at DATA (right after TEXT up to the file's end), as $BEGINDATA/$ENDDATA say.
    ''' </summary>
    Private Shared Function ReadFcs(path As String, ByRef fcs As Byte(), ByRef off As Integer()) As Dictionary(Of String, String)
        fcs = File.ReadAllBytes(path)
        Dim hdr = Text.Encoding.ASCII.GetString(fcs, 0, 58)
        Assert.StartsWith("FCS3.1", hdr)
        off = Enumerable.Range(0, 4).Select(Function(i) Integer.Parse(hdr.Substring(10 + 8 * i, 8).Trim())).ToArray()
        Assert.Equal(58, off(0))
        Assert.Equal(CByte(AscW("\"c)), fcs(off(0)))
        Assert.Equal(CByte(AscW("\"c)), fcs(off(1)))
        ' A doubled delimiter stands for the delimiter inside a keyword or value (FCS 3.1)
        Dim words = Text.Encoding.ASCII.GetString(fcs, off(0) + 1, off(1) - off(0) - 1).Replace("\\", vbNullChar).Split("\"c).Select(Function(w) w.Replace(vbNullChar, "\")).ToArray()
        Dim kw As New Dictionary(Of String, String)
        For i = 0 To words.Length - 2 Step 2
            kw(words(i)) = words(i + 1)
        Next
        Dim dataOff = {Integer.Parse(kw("$BEGINDATA")), Integer.Parse(kw("$ENDDATA"))}
        Assert.Equal(off(1) + 1, dataOff(0))
        Assert.Equal(fcs.Length - 1, dataOff(1))
        ' Data offsets past 99,999,999 are 0 in the header (FCS 3.1)
        Assert.Equal(If(dataOff(1) <= 99999999, dataOff, {0, 0}), {off(2), off(3)})
        Return kw
    End Function

    <Fact>
    Public Sub FcsOffsetsHoldForEveryTextLength()
        Dim dfw As New DataFileWrapper(MakeFile("fcs"), False)
        Dim fcsFile = Path.Combine(_out, "t.fcs")
        For n = 0 To 1000 ' the remarks ($COM) make TEXT longer, so the offsets grow past 1000
            dfw.MeasurementSettings.UserRemarks = New String("r"c, n + 1)
            Dim w As New FCS_Writer("fcs.cyz", fcsFile, dfw)
            w.AddColumn("a")
            w.WriteHeaders()
            w.AddValue(1.5F)
            w.WriteValues()
            w.Close()
            Dim fcs As Byte() = Nothing, off As Integer() = Nothing
            Assert.Equal(dfw.MeasurementSettings.UserRemarks, ReadFcs(fcsFile, fcs, off)("$COM"))
            Assert.Equal(1.5F, BitConverter.ToSingle(fcs, off(2)))
        Next
    End Sub

    <Fact>
    Public Sub FcsDataEndingPastTheHeaderFieldsIsGivenInText()
        Dim dfw As New DataFileWrapper(MakeFile("fcs"), False)
        Dim fcsFile = Path.Combine(_out, "big.fcs")
        Dim w As New FCS_Writer("fcs.cyz", fcsFile, dfw)
        For c = 1 To 100 : w.AddColumn("c" & c) : Next
        w.WriteHeaders()
        Dim row(99) As Single
        For p = 0 To 250000 ' 100 singles an event: the data ends past 99,999,999
            row(99) = p
            w.AddValues(row)
            w.WriteValues()
        Next
        w.Close()
        Dim fcs As Byte() = Nothing, off As Integer() = Nothing
        Dim kw = ReadFcs(fcsFile, fcs, off)
        Assert.Equal(250000.0F, BitConverter.ToSingle(fcs, Integer.Parse(kw("$ENDDATA")) - 3))
        File.Delete(fcsFile)
    End Sub

    Private Class MatArray
        Public Name As String
        Public ClassId As Integer
        Public Dims As Integer()
        Public Data As Byte()
    End Class

    ''' <summary>Top-level arrays of a MAT level 5 file (after the 128-byte header: tagged miMATRIX elements).</summary>
    Private Shared Function ReadMat(path As String) As List(Of MatArray)
        Dim res As New List(Of MatArray)
        Using r As New BinaryReader(File.OpenRead(path))
            Assert.StartsWith("MATLAB 5.0 MAT-file", Text.Encoding.ASCII.GetString(r.ReadBytes(116)))
            r.ReadBytes(8)
            Assert.Equal(&H100, r.ReadInt16())
            Assert.Equal("IM", Text.Encoding.ASCII.GetString(r.ReadBytes(2)))
            While r.BaseStream.Position < r.BaseStream.Length
                Dim el = ReadElement(r)
                Assert.Equal(14, el.Item1) ' miMATRIX
                Using m As New BinaryReader(New MemoryStream(el.Item2))
                    Dim flags = ReadElement(m).Item2
                    Dim dims = ReadElement(m).Item2
                    Dim a As New MatArray With {.ClassId = flags(0),
                        .Dims = Enumerable.Range(0, dims.Length \ 4).Select(Function(i) BitConverter.ToInt32(dims, 4 * i)).ToArray(),
                        .Name = Text.Encoding.ASCII.GetString(ReadElement(m).Item2)}
                    If a.ClassId <> 1 Then a.Data = ReadElement(m).Item2 ' a cell holds arrays, not data
                    res.Add(a)
                End Using
            End While
        End Using
        Return res
    End Function

    ''' <summary>One data element (type, bytes), normal or small (type and size in one word), with its padding.</summary>
    Private Shared Function ReadElement(r As BinaryReader) As Tuple(Of Integer, Byte())
        Dim type = r.ReadInt32()
        If (type >> 16) <> 0 Then
            Dim small = r.ReadBytes(4)
            Return Tuple.Create(type And &HFFFF, small.Take(type >> 16).ToArray())
        End If
        Dim n = r.ReadInt32()
        Dim data = r.ReadBytes(n)
        r.ReadBytes((8 - n Mod 8) Mod 8)
        Return Tuple.Create(type, data)
    End Function
End Class
