Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.SegmentedData

Namespace Data

    ''' <summary>
    ''' Reading data files. Two layouts exist, both BinaryFormatter: segmented (a
    ''' SegmentedDataFileHeader at offset 0, particle segments, then the DataFile; see
    ''' BaseDataSegmentSaver) and old (one whole DataFile holding the particles in Data).
    ''' </summary>
    Public Class DataFunctions

        ''' <summary>The DataFile of the file at path, with dfi set for a segmented file.</summary>
        Public Shared Function loadDatafile(path As String) As DataFile
            Dim df As DataFile
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim bf As New BinaryFormatter()
                Dim first = bf.Deserialize(fs)
                Dim header = TryCast(first, SegmentedDataFileHeader)
                If header IsNot Nothing Then
                    fs.Seek(header.df_info.Offset, SeekOrigin.Begin)
                    df = CType(bf.Deserialize(fs), DataFile)
                    df.dfi = header
                Else
                    df = TryCast(first, DataFile)
                    If df Is Nothing Then Throw New SerializationException(String.Format("'{0}' is not a data file", path))
                End If
            End Using
            df.path = path
            If df.MeasurementSettings IsNot Nothing Then df.MeasurementSettings.CytoSettings = df.SolraVikSetting
            Return df
        End Function

        Public Shared Function loadDatafileSegment(path As String, info As SegmentInfo) As ParticleDataSegment
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                fs.Seek(info.Offset, SeekOrigin.Begin)
                Return CType(New BinaryFormatter().Deserialize(fs), ParticleDataSegment)
            End Using
        End Function

        ''' <summary>
        ''' Reads an old-layout data file written by another version of the program: types are
        ''' bound by name to this version's assemblies, whatever version the file names.
        ''' </summary>
        Public Shared Function fixOldDataFile(path As String) As DataFile
            Dim df As DataFile
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim bf As New BinaryFormatter() With {.Binder = New AnyVersionBinder(), .AssemblyFormat = Formatters.FormatterAssemblyStyle.Simple}
                df = CType(bf.Deserialize(fs), DataFile)
            End Using
            df.path = path
            Return df
        End Function

        Private Class AnyVersionBinder
            Inherits SerializationBinder

            Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
                Dim simpleName = New Reflection.AssemblyName(assemblyName).Name
                Dim asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = simpleName)
                If asm Is Nothing Then Return Type.GetType(typeName & ", " & simpleName)
                ' Generic arguments name their assemblies too: strip their versions.
                Dim t = asm.GetType(Text.RegularExpressions.Regex.Replace(typeName, ", Version=[^,\]]*, Culture=[^,\]]*, PublicKeyToken=[^,\]]*", ""))
                Return If(t, Type.GetType(typeName))
            End Function
        End Class

        ''' <summary>
        ''' The particles of the wrapper's file in file order: read segment by segment from a
        ''' segmented file (images matched by particle ID), or split from Data in the old layout.
        ''' </summary>
        Friend Shared Function ReadParticles(dfw As DataFileWrapper, multiThreaded As Boolean) As IEnumerable(Of Particle)
            Dim df = dfw.rawDataFile
            If df.dfi Is Nothing Then Return SplitOldData(dfw)
            Dim images = ImagesByID(df)
            Dim type = If(dfw.MeasurementSettings.SmartTriggeringEnabled, DataSegmentType.SmartTriggerParticleData, DataSegmentType.ParticleData)
            Dim segments = df.dfi.Segments.Where(Function(s) s.Type = type)
            Dim decode = Function(s As SegmentInfo) loadDatafileSegment(df.path, s).Particles.Select(Function(rp) ToParticle(dfw, rp, images)).ToList()
            If multiThreaded Then Return segments.AsParallel().AsOrdered().SelectMany(decode)
            Return segments.SelectMany(decode)
        End Function

        Private Shared Function ToParticle(dfw As DataFileWrapper, rp As RawParticle, images As Dictionary(Of Integer, IO.MemoryStream)) As Particle
            Dim start = dfw.MeasurementInfo.MeasurementStart
            Dim img As IO.MemoryStream = Nothing
            If images.TryGetValue(rp.ID, img) Then Return New ImagedParticle(rp, dfw.CytoSettings, dfw.MeasurementSettings, start, img)
            Return New Particle(rp, dfw.CytoSettings, dfw.MeasurementSettings, start)
        End Function

        Private Shared Function ImagesByID(df As DataFile) As Dictionary(Of Integer, IO.MemoryStream)
            Dim res As New Dictionary(Of Integer, IO.MemoryStream)
            If df.dfi IsNot Nothing Then
                For Each s In df.dfi.Segments.Where(Function(x) x.Type = DataSegmentType.IIFParticleData)
                    For Each rp As RawIIFParticle In loadDatafileSegment(df.path, s).Particles
                        res(rp.ID) = rp.ImageStream
                    Next
                Next
            ElseIf df.Images IsNot Nothing Then
                For Each i In df.Images
                    res(i.ID) = i.ImageStreamData
                Next
            End If
            Return res
        End Function

        ''' <summary>Number of images whose ID no particle of the file has.</summary>
        Friend Shared Function UnmatchedImages(dfw As DataFileWrapper) As Integer
            Dim ids = New HashSet(Of Integer)(dfw.SplittedParticles.Select(Function(p) p.ID))
            Return ImagesByID(dfw.rawDataFile).Keys.Where(Function(id) Not ids.Contains(id)).Count()
        End Function

        ''' <summary>Splits the old layout's Data (see DataWrapperFunctions.createMultiPlexedData).</summary>
        Private Shared Iterator Function SplitOldData(dfw As DataFileWrapper) As IEnumerable(Of Particle)
            Dim df = dfw.rawDataFile
            If df.Data Is Nothing Then Return
            Dim images = ImagesByID(df)
            Dim cs = dfw.CytoSettings
            Dim nCh = cs.channels.Length
            Using r As New BinaryReader(New MemoryStream(df.Data))
                While r.BaseStream.Position < r.BaseStream.Length
                    Dim id = r.ReadInt32()
                    Dim nSamples = r.ReadInt32()
                    Dim toa = r.ReadSingle()
                    Dim ch = Particle.Demultiplex(r.ReadBytes(nSamples * nCh), toa, cs, dfw.MeasurementSettings)
                    Dim img As IO.MemoryStream = Nothing
                    If images.TryGetValue(id, img) Then
                        Yield New ImagedParticle(ch, id, cs, dfw.MeasurementSettings, img)
                    Else
                        Yield New Particle(ch, id, cs, dfw.MeasurementSettings)
                    End If
                End While
            End Using
        End Function
    End Class

    Public Class DataWrapperFunctions

        ''' <summary>
        ''' The particles in the old layout's Data: per particle its ID (Int32), number of samples
        ''' (Int32), arrival in seconds after the start (Single), then its multiplexed bytes.
        ''' </summary>
        Public Shared Function createMultiPlexedData(particles As List(Of Particle), cs As SolraVikSetting) As Byte()
            Using ms As New MemoryStream(), w As New BinaryWriter(ms)
                For Each p In particles
                    w.Write(p.ID)
                    w.Write(p.Length)
                    w.Write(p.TimeOfArrivalRelative)
                    w.Write(p.getMultiPlexedByteData())
                Next
                w.Flush()
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>
        ''' Writes the given particles of dfw (whose file is origPath) as an old-layout data file
        ''' at outPath, with the reduction recorded.
        ''' </summary>
        Public Shared Sub writeSubsetCyzFile(origPath As String, dfw As DataFileWrapper, particles As List(Of Particle), outPath As String, comment As String)
            Dim df = DataFunctions.loadDatafile(origPath)
            Dim ri = df.ReductionInfo
            If ri.OriginalNumber = 0 Then ri.OriginalNumber = df.MeasurementInfo.NumberofSavedParticles
            ri.OriginalSize = New FileInfo(origPath).Length / 1048576
            ri.ReductionDate = Now
            ri.SourceFileName = Path.GetFileName(origPath)
            ri.TextComment = comment
            ri.WasReduced = True
            df.MeasurementSettings.SegmentedDatafile = False
            df.Sets = Nothing ' clusters index the original's particles (as WriteSegmentedCyzFile)
            df.Data = createMultiPlexedData(particles, dfw.CytoSettings)
            df.Images = particles.OfType(Of ImagedParticle)().Select(Function(p) New DSP.IIFImage With {.ID = p.ID, .ImageStreamData = p.ImageHandling.ImageStream, .time = p(df.MeasurementInfo.MeasurementStart)}).ToArray()
            df.MeasurementInfo.NumberofSavedParticles = particles.Count
            df.MeasurementInfo.NumberOfPictures = df.Images.Length
            Serializing.Serializing.SaveToFile(outPath, df)
        End Sub
    End Class

    Public Interface IParticleProvider
        ''' <summary>The next particle in p; False at the end.</summary>
        Function GetNext(ByRef p As Particle) As Boolean
    End Interface

    ''' <summary>Hands out the particles of a data file one at a time.</summary>
    Public Class ParticleProvider
        Implements IParticleProvider

        Private ReadOnly _particles As IEnumerator(Of Particle)

        Private Sub New(particles As IEnumerable(Of Particle))
            _particles = particles.GetEnumerator()
        End Sub

        ''' <summary>Streams a segmented file segment by segment; else the particles held by dfw.</summary>
        Public Shared Function Create(dfw As DataFileWrapper) As IParticleProvider
            If dfw.rawDataFile.dfi IsNot Nothing Then Return New ParticleProvider(DataFunctions.ReadParticles(dfw, False))
            Return New ParticleProvider(dfw.SplittedParticles)
        End Function

        Public Function GetNext(ByRef p As Particle) As Boolean Implements IParticleProvider.GetNext
            If _particles.MoveNext() Then
                p = _particles.Current
                Return True
            End If
            p = Nothing
            Return False
        End Function
    End Class
End Namespace
