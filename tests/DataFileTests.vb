Imports System.IO
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Data
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.Data.SegmentedData
Imports SolraVik.MeasurementSettings
Imports Xunit

''' <summary>Data files made from generated particles, saved by the project's savers and read back.</summary>
Public Class DataFileTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "dft_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _start As New DateTime(2020, 5, 6, 7, 8, 9)

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    Friend Function Preset() As SolraVikSetting
        Return Machines.getCytoSettings(Machines.Galdera_SerNr)
    End Function

    Friend Function NewDataFile(cs As SolraVikSetting, nParticles As Integer) As DataFile
        Dim m As New Measurement With {.BlockSize = 4096, .SamplePompSpeed = 2.0, .SegmentedDatafile = True, .UserRemarks = "test"}
        m.ChannelDataConversion = Enumerable.Repeat(LogConversion.OriginalLog, cs.channels.Length).ToArray()
        Dim mi As New MeasurementInfo With {.MeasurementStart = _start, .ActualMeasureTime = 10, .NumberofSavedParticles = nParticles, .NumberofParticles_smartTriggered = nParticles}
        Return New DataFile With {.MeasurementSettings = m, .MeasurementInfo = mi, .SolraVikSetting = cs}
    End Function

    ''' <summary>Pulses of different length and height, with IDs 100, 101, ...; the one with ID 102 has an image.</summary>
    Friend Function MakeParticles(df As DataFile, n As Integer) As List(Of Particle)
        Dim res As New List(Of Particle)
        For i = 0 To n - 1
            Dim p = Generator.generateParticleFj(20 + 7 * i, 50 + 40 * i, df.SolraVikSetting, df.MeasurementSettings)
            If i = 2 Then
                Dim ms As New MemoryStream()
                Using bmp As New Bitmap(40, 30)
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.Black)
                        g.FillEllipse(Brushes.White, 10, 8, 12, 10)
                    End Using
                    bmp.Save(ms, Imaging.ImageFormat.Png)
                End Using
                res.Add(New ImagedParticle(p.ChannelData_Hardware.ToArray(), 100 + i, df.SolraVikSetting, df.MeasurementSettings, ms))
            Else
                res.Add(New Particle(p.ChannelData_Hardware.ToArray(), 100 + i, df.SolraVikSetting, df.MeasurementSettings))
            End If
        Next
        Return res
    End Function

    ''' <summary>The particles arrive secondsApart after each other, the first at MeasurementStart.</summary>
    Friend Function SaveSegmented(path As String, df As DataFile, particles As List(Of Particle), Optional secondsApart As Double = 0) As SegmentedDataFileHeader
        Using saver As New SynchDataSegmentSaver(path)
            Dim parts As New BigDataProcessor(DataSegmentType.ParticleData, 2, saver)
            Dim images As New BigDataProcessor(DataSegmentType.IIFParticleData, 2, saver)
            For Each p In particles
                Dim arrival = p(_start).AddSeconds(secondsApart * particles.IndexOf(p))
                parts.add(New RawParticle(p, p.ID, Nothing, arrival))
                If p.hasImage Then images.add(New RawIIFParticle(p, Nothing, arrival))
            Next
            parts.writeRemaindertoPBuf()
            images.writeRemaindertoPBuf()
            saver.FlushSegmentsToDisk()
            saver.WriteDataFileInfo(df)
            Return saver.FinalizeDataFile()
        End Using
    End Function

    Private Shared Sub AssertSameParticles(expected As IList(Of Particle), actual As IList(Of Particle))
        Assert.Equal(expected.Count, actual.Count)
        For i = 0 To expected.Count - 1
            Assert.Equal(expected(i).ID, actual(i).ID)
            Assert.Equal(expected(i).hasImage, actual(i).hasImage)
            Assert.Equal(expected(i).getMultiPlexedByteData(), actual(i).getMultiPlexedByteData())
            Assert.Equal(expected(i).ChannelData.Length, actual(i).ChannelData.Length)
            For c = 0 To expected(i).ChannelData.Length - 1
                For Each k In {ChannelData.ParameterSelector.Maximum, ChannelData.ParameterSelector.Total, ChannelData.ParameterSelector.Length, ChannelData.ParameterSelector.SampleLength}
                    Assert.Equal(expected(i).ChannelData(c)(k), actual(i).ChannelData(c)(k))
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub SegmentedFileReadsBackParticlesInfoAndConcentration()
        Dim cs = Preset()
        Dim df = NewDataFile(cs, 5)
        Dim particles = MakeParticles(df, 5)
        Dim path = IO.Path.Combine(_dir, "seg.cyz")
        SaveSegmented(path, df, particles)

        Dim dfw As New DataFileWrapper(path, True)
        AssertSameParticles(particles, dfw.SplittedParticles)
        Assert.Equal(_start, dfw.MeasurementInfo.MeasurementStart)
        Assert.Equal("test", dfw.MeasurementSettings.UserRemarks)
        Assert.Same(dfw.CytoSettings, dfw.MeasurementSettings.CytoSettings)
        Assert.Equal(5 / (2.0 * 10), dfw.Concentration(ConcentrationModeEnum.cytometer), 6)
        Assert.Equal(1, dfw.SplittedParticlesWithImages.Length)
        Assert.Equal(102, dfw.getParticleByID(102).ID)
        Assert.False(dfw.IsBadImageMatchingCytoUsbVersion)
        ' Larger pulses give larger maxima: the parameters follow the data
        Assert.True(dfw.SplittedParticles(4).ChannelData(1)(ChannelData.ParameterSelector.Maximum) > dfw.SplittedParticles(0).ChannelData(1)(ChannelData.ParameterSelector.Maximum))
    End Sub

    <Fact>
    Public Sub SegmentsReadOneByOne()
        Dim df = NewDataFile(Preset(), 5)
        Dim particles = MakeParticles(df, 5)
        Dim path = IO.Path.Combine(_dir, "seg.cyz")
        SaveSegmented(path, df, particles)

        Dim header = New DataFileWrapper(path, False).rawDataFile.dfi
        Dim ids As New List(Of Integer)
        Dim n = 0
        Dim info = header.GetSegmentInfoOfType(DataSegmentType.ParticleData, n)
        While info IsNot Nothing
            ids.AddRange(DataFunctions.loadDatafileSegment(path, info).Particles.Select(Function(rp) rp.ID))
            n += 1
            info = header.GetSegmentInfoOfType(DataSegmentType.ParticleData, n)
        End While
        Assert.Equal(3, n)
        Assert.Equal({100, 101, 102, 103, 104}, ids)
        Dim provider = ParticleProvider.Create(New DataFileWrapper(path, False))
        Dim p As Particle = Nothing
        Dim streamed As New List(Of Particle)
        While provider.GetNext(p)
            streamed.Add(p)
        End While
        AssertSameParticles(particles, streamed)
    End Sub

    <Fact>
    Public Sub RawParticleProviderReadsSegmentBySegmentWithImages()
        Dim df = NewDataFile(Preset(), 5)
        df.MeasurementSettings.IIFCheck = True
        Dim path = IO.Path.Combine(_dir, "raw.cyz")
        SaveSegmented(path, df, MakeParticles(df, 5))
        Dim provider As New RawParticleProvider(New DataFileWrapper(path, False), path)
        Dim rp As RawParticle = Nothing, irp As RawIIFParticle = Nothing
        Dim ids As New List(Of Integer), imaged As New List(Of Integer)
        While provider.GetNext(rp, irp)
            ids.Add(rp.ID)
            If irp IsNot Nothing Then imaged.Add(irp.ID)
        End While
        Assert.Equal({100, 101, 102, 103, 104}, ids)
        Assert.Equal({102}, imaged)
        Assert.True(provider.Eof())
        Assert.Equal(5L, provider.GetNumberOfMatchingParticles())
    End Sub

    <Fact>
    Public Sub OldLayoutFileReadsBack()
        Dim cs = Preset()
        Dim df = NewDataFile(cs, 4)
        Dim particles = MakeParticles(df, 4)
        df.MeasurementSettings.SegmentedDatafile = False
        df.Data = DataWrapperFunctions.createMultiPlexedData(particles, cs)
        Dim path = IO.Path.Combine(_dir, "old.cyz")
        SolraVik.Serializing.Serializing.SaveToFile(path, df)

        Dim dfw As New DataFileWrapper(path, False)
        Assert.Null(dfw.rawDataFile.dfi)
        ' The image is not in Data, so the particle comes back without it
        particles(2) = New Particle(particles(2).ChannelData_Hardware.ToArray(), 102, cs, df.MeasurementSettings)
        AssertSameParticles(particles, dfw.SplittedParticles)
        Assert.Equal(4, dfw.MeasurementInfo.NumberofSavedParticles)
    End Sub

    <Fact>
    Public Sub SubsetAndResaveKeepParticlesAndRemarks()
        Dim df = NewDataFile(Preset(), 5)
        Dim particles = MakeParticles(df, 5)
        Dim path = IO.Path.Combine(_dir, "seg.cyz")
        SaveSegmented(path, df, particles)
        Dim dfw As New DataFileWrapper(path, False)

        Dim subsetPath = IO.Path.Combine(_dir, "subset.cyz")
        Dim subset = dfw.SplittedParticles.Skip(1).Take(2).ToList()
        DataWrapperFunctions.writeSubsetCyzFile(path, dfw, subset, subsetPath, "two")
        Dim sub1 As New DataFileWrapper(subsetPath, False)
        AssertSameParticles(subset, sub1.SplittedParticles)
        Assert.True(sub1.ReductionInfo.WasReduced)
        Assert.Equal(5, sub1.ReductionInfo.OriginalNumber)
        Assert.Equal(1, sub1.SplittedParticlesWithImages.Length)

        dfw.MeasurementSettings.UserRemarks = "changed"
        dfw.SaveToFile(path)
        Dim again As New DataFileWrapper(path, False)
        Assert.Equal("changed", again.MeasurementSettings.UserRemarks)
        AssertSameParticles(particles, again.SplittedParticles)
        dfw.ParticleReducer = 0 ' reads the particles again: the open wrapper reads the file it wrote
        AssertSameParticles(particles, dfw.SplittedParticles)
    End Sub

    <Fact>
    Public Sub ParticleReducerLoadsSubsetButSaveKeepsAll()
        Dim df = NewDataFile(Preset(), 5)
        Dim particles = MakeParticles(df, 5)
        Dim path = IO.Path.Combine(_dir, "seg.cyz")
        SaveSegmented(path, df, particles)
        Dim dfw As New DataFileWrapper(path, False) With {.ParticleReducer = 3}
        Assert.Equal(3, dfw.SplittedParticles.Length)
        Assert.Equal({0, 1, 2}, dfw.SplittedParticles.Select(Function(p) p.Index))
        Dim copy = IO.Path.Combine(_dir, "copy.cyz")
        dfw.SaveToFile(copy)
        Assert.Equal(5, New DataFileWrapper(copy, False).SplittedParticles.Length)
    End Sub

    <Fact>
    Public Sub NotesSavedAsTheNotepadDoesKeepEveryParticleAndTheOpenFileReadable()
        Dim df = NewDataFile(Preset(), 5)
        Dim particles = MakeParticles(df, 5)
        Dim path = IO.Path.Combine(_dir, "notes.cyz")
        SaveSegmented(path, df, particles)
        Dim dfw As New DataFileWrapper(path, False) With {.ParticleReducer = 3}
        Assert.Equal(3, dfw.SplittedParticles.Length)
        ' As ctrlNotepad.saveCurrentDatafile: keep the file as <name>.original, then save the notes into <name>
        File.Move(path, path & ".original")
        dfw.MeasurementSettings.UserRemarks = "new notes"
        dfw.SaveToFile(path)
        Dim saved As New DataFileWrapper(path, False)
        Assert.Equal("new notes", saved.MeasurementSettings.UserRemarks)
        AssertSameParticles(particles, saved.SplittedParticles)
        dfw.ParticleReducer = -1
        AssertSameParticles(particles, dfw.SplittedParticles)
    End Sub

    <Fact>
    Public Sub MissingFileThrowsFileNotFound()
        Assert.Throws(Of FileNotFoundException)(Function() New DataFileWrapper(IO.Path.Combine(_dir, "none.cyz"), False))
    End Sub

    <Fact>
    Public Sub TruncatedFileThrowsSerializationError()
        Dim df = NewDataFile(Preset(), 3)
        Dim path = IO.Path.Combine(_dir, "seg.cyz")
        SaveSegmented(path, df, MakeParticles(df, 3))
        Dim bytes = File.ReadAllBytes(path)
        File.WriteAllBytes(path, bytes.Take(bytes.Length - 200).ToArray())
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() New DataFileWrapper(path, False))
        File.WriteAllBytes(path, bytes.Take(100).ToArray())
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() New DataFileWrapper(path, False))
    End Sub
    <Fact>
    Public Sub ParametersOfATwoPeakPulse()
        Dim cs = Preset()
        Dim ch As New ChannelData_Hardware(LogConversion.OriginalLog, New Single() {0, 10, 2, 10, 0, 0}, cs.channels(1), cs, 1.5F)
        Assert.Equal(2.0F, ch(ChannelData.ParameterSelector.NumberOfCells))
        Assert.Equal(2.0F, ch(ChannelData.ParameterSelector.Length))
        Assert.Equal(6.0F, ch(ChannelData.ParameterSelector.SampleLength))
        Assert.Equal(22.0F, ch(ChannelData.ParameterSelector.Total))
        Assert.Equal(10.0F, ch(ChannelData.ParameterSelector.PeakValue))
        Assert.Equal(2.0F, ch(ChannelData.ParameterSelector.CentreOfGravity))
        Assert.Equal(1.5F, ch(ChannelData.ParameterSelector.TimeOfArrival))
        Assert.Equal(ChannelData.ParameterSelector.FillFactor, ChannelData.getParameterFromName("Fill factor"))
    End Sub
End Class
