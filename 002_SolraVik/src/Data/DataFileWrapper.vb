Imports System.ComponentModel
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.SegmentedData
Imports SolraVik.MeasurementSettings

Namespace Data

    Public Enum ConcentrationModeEnum
        Automatic
        Pre_measurement_PIC
        LowConcentration
        cytometer
    End Enum

    ''' <summary>
    ''' An opened data file: its settings and measurement info, and its particles, read when
    ''' first asked for.
    ''' </summary>
    Public Class DataFileWrapper
        Public Enum ConcentrationHealthStatusEnum
            OK
            Warning
            Err
        End Enum

        ''' <summary>Relative difference between counted and pre-measured concentration that counts as a mismatch.</summary>
        Private Const MAX_CONCENTRATION_MISMATCH As Double = 0.3

        Private ReadOnly _df As DataFile
        Private ReadOnly _multiThreaded As Boolean
        Private _particles As Particle()
        Private _particleReducer As Integer = -1

        ''' <summary>Opens the data file at path (either layout).</summary>
        Public Sub New(path As String, multiThreaded As Boolean)
            Me.New(DataFunctions.loadDatafile(path), multiThreaded)
        End Sub

        Public Sub New(df As DataFile, multiThreaded As Boolean)
            _df = df
            _multiThreaded = multiThreaded
            If df.MeasurementSettings IsNot Nothing Then df.MeasurementSettings.CytoSettings = df.SolraVikSetting
        End Sub

        <Browsable(False)>
        Public ReadOnly Property rawDataFile As DataFile
            Get
                Return _df
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property CytoSettings As SolraVikSetting
            Get
                Return _df.SolraVikSetting
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property MeasurementSettings As Measurement
            Get
                Return _df.MeasurementSettings
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property MeasurementInfo As MeasurementInfo
            Get
                Return _df.MeasurementInfo
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property ReductionInfo As ReductionInfo
            Get
                Return _df.ReductionInfo
            End Get
        End Property

        ''' <summary>
        ''' Largest number of particles to load; a file with more gives a random subset of this
        ''' size (in file order). -1 (or 0) loads all.
        ''' </summary>
        <Browsable(False)>
        Public Property ParticleReducer As Integer
            Get
                Return _particleReducer
            End Get
            Set(value As Integer)
                If value <> _particleReducer Then _particles = Nothing
                _particleReducer = value
            End Set
        End Property

        ''' <summary>Set by the application from the user's choice for the imaging spike filter.</summary>
        <Browsable(False)>
        Public Property EnableEawagFiltering As Boolean

        ''' <summary>Whether the imaging spike filter was applied to the particles of this file.</summary>
        <Browsable(False)>
        Public ReadOnly Property AlterelFiltered As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>All (or, with ParticleReducer, a subset of the) particles of the file.</summary>
        <Browsable(False)>
        Public ReadOnly Property SplittedParticles As Particle()
            Get
                If _particles Is Nothing Then _particles = LoadParticles()
                Return _particles
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property SplittedParticlesWithImages As ImagedParticle()
            Get
                Return SplittedParticles.OfType(Of ImagedParticle)().ToArray()
            End Get
        End Property

        Private Function LoadParticles() As Particle()
            Dim all = DataFunctions.ReadParticles(Me, _multiThreaded).ToList()
            If _particleReducer > 0 AndAlso all.Count > _particleReducer Then
                Dim r As New Random()
                Dim keep = Enumerable.Range(0, all.Count).OrderBy(Function(i) r.Next()).Take(_particleReducer).OrderBy(Function(i) i)
                all = keep.Select(Function(i) all(i)).ToList()
            End If
            For i = 0 To all.Count - 1
                all(i).Index = i
            Next
            Return all.ToArray()
        End Function

        ''' <summary>The particle with this ID, or Nothing.</summary>
        Public Function getParticleByID(id As Integer) As Particle
            Return SplittedParticles.FirstOrDefault(Function(p) p.ID = id)
        End Function

        ''' <summary>The particles meeting all (And) or any (Or) of the smart trigger settings.</summary>
        Public Function SmartTrigger(settings As SmartTriggerSettings(), combination As SmartTriggerCombinationT) As Particle()
            If combination = SmartTriggerCombinationT.SmartTriggerAnd Then
                Return SplittedParticles.Where(Function(p) settings.All(Function(s) s.Matches(p))).ToArray()
            End If
            Return SplittedParticles.Where(Function(p) settings.Any(Function(s) s.Matches(p))).ToArray()
        End Function

        ''' <summary>True when imaging was on and some image has no particle with its ID.</summary>
        <Browsable(False)>
        Public ReadOnly Property IsBadImageMatchingCytoUsbVersion As Boolean
            Get
                Return DataFunctions.UnmatchedImages(Me) > 0
            End Get
        End Property

        ''' <summary>Sample volume pumped from the start of flushing to the end of acquisition, in µL.</summary>
        <DisplayName("Pumped volume (µL)"), Category("Measurement"), DataBase.Attributes.Format("0.00")>
        Public ReadOnly Property pumpedVolume As Double
            Get
                Return MeasurementSettings.SamplePompSpeed * (MeasurementInfo.endAcquireTime - MeasurementInfo.startFlushTime)
            End Get
        End Property

        ''' <summary>Sample volume that passed during acquisition, in µL.</summary>
        <DisplayName("Analysed volume"), Category("Measurement"), DataBase.Attributes.Format("0.00")>
        Public ReadOnly Property analyzedVolume As Double
            Get
                Return MeasurementSettings.SamplePompSpeed * MeasurementInfo.ActualMeasureTime
            End Get
        End Property

        ''' <summary>
        ''' Particles per µL: cytometer = all particles counted, LowConcentration = particles
        ''' saved, each over the analysed volume; Pre_measurement_PIC = the hardware count before
        ''' the measurement; Automatic = cytometer.
        ''' </summary>
        Public ReadOnly Property Concentration(Optional mode As ConcentrationModeEnum = ConcentrationModeEnum.Automatic) As Double
            Get
                Select Case mode
                    Case ConcentrationModeEnum.Pre_measurement_PIC
                        Return MeasurementInfo.PreConcentration
                    Case ConcentrationModeEnum.LowConcentration
                        Return If(analyzedVolume > 0, MeasurementInfo.NumberofSavedParticles / analyzedVolume, 0)
                    Case Else
                        Return If(analyzedVolume > 0, MeasurementInfo.NumberofParticles_smartTriggered / analyzedVolume, 0)
                End Select
            End Get
        End Property

        <DisplayName("Concentration"), Category("Measurement"), DataBase.Attributes.Format("0.00")>
        Public ReadOnly Property ActualConcentration As Double
            Get
                Return Concentration(ConcentrationModeEnum.Automatic)
            End Get
        End Property

        ''' <summary>
        ''' Err when no volume was analysed (no concentration), Warning when the pre-measured
        ''' concentration differs more than 30% from the counted one (as sensorChecks reports them).
        ''' </summary>
        <Browsable(False)>
        Public ReadOnly Property ConcentrationHealthStatus As ConcentrationHealthStatusEnum
            Get
                If analyzedVolume <= 0 Then Return ConcentrationHealthStatusEnum.Err
                Dim pre = Concentration(ConcentrationModeEnum.Pre_measurement_PIC)
                Dim counted = Concentration(ConcentrationModeEnum.cytometer)
                If pre > 0 AndAlso Math.Abs(counted - pre) / pre > MAX_CONCENTRATION_MISMATCH Then Return ConcentrationHealthStatusEnum.Warning
                Return ConcentrationHealthStatusEnum.OK
            End Get
        End Property

        ''' <summary>
        ''' Writes the particles held and the data file information (with any changed remarks) as
        ''' a segmented data file, replacing a file at path. An old-layout file becomes segmented.
        ''' </summary>
        Public Sub SaveToFile(path As String)
            ' All particles: read again from the source file when it is there (ParticleReducer
            ' may have left a subset in memory), else the ones held.
            ' A file gone from path but kept as <name>.original (ctrlNotepad's backup) is read from there.
            If Not IO.File.Exists(_df.path) AndAlso IO.File.Exists(_df.path & ".original") Then _df.path &= ".original"
            Dim particles As IEnumerable(Of Particle) = SplittedParticles
            If _particleReducer > 0 AndAlso IO.File.Exists(_df.path) Then particles = DataFunctions.ReadParticles(Me, False)
            Dim tmpPath = path & ".saving"
            Using saver As New SynchDataSegmentSaver(tmpPath)
                Dim start = MeasurementInfo.MeasurementStart
                Dim dataType = If(MeasurementSettings.SmartTriggeringEnabled, DataSegmentType.SmartTriggerParticleData, DataSegmentType.ParticleData)
                Dim parts As New BigDataProcessor(dataType, 1000, saver)
                Dim images As New BigDataProcessor(DataSegmentType.IIFParticleData, 100, saver)
                For Each p In particles
                    parts.add(New RawParticle(p, p.ID, Nothing, p(start)))
                    If p.hasImage Then images.add(New RawIIFParticle(p, Nothing, p(start)))
                Next
                parts.writeRemaindertoPBuf()
                images.writeRemaindertoPBuf()
                saver.FlushSegmentsToDisk()
                _df.MeasurementSettings.SegmentedDatafile = True
                _df.Data = Nothing
                _df.Images = Nothing
                saver.WriteDataFileInfo(_df)
                _df.dfi = saver.FinalizeDataFile()
            End Using
            If IO.File.Exists(path) Then IO.File.Delete(path)
            IO.File.Move(tmpPath, path)
            _df.path = path ' the wrapper now reads the file it wrote
        End Sub
    End Class
End Namespace
