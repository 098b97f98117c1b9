Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.SegmentedData

Namespace Data
''' <summary>
''' Reads particles one at a time from a segmented data file, walking its particle-data segments in
''' order and, when imaging is enabled, a parallel run of imaged-particle segments paired by
''' particle ID; only particles that pass the optional set filter are returned.
''' </summary>
Public Class RawParticleProvider

    Private ReadOnly _dfw As DataFileWrapper
    Private ReadOnly _filePath As String
    ''' <summary>
    ''' When Nothing, every particle is returned; otherwise each particle is tested against this
    ''' set.
    ''' </summary>
    Private ReadOnly _selectedSet As CytoSet = Nothing
    Private ReadOnly _dataSegmentType As DataSegmentType
    Private _currentDataSegment As ParticleDataSegment = Nothing
    Private _currentDataSegmentIdx As Integer = 0
    Private _nextDataParticleIdx As Integer = 0
    Private _currentImageSegment As ParticleDataSegment = Nothing
    Private _currentImageSegmentIdx As Integer = 0
    Private _nextImagedParticleIdx As Integer = 0
    Private _eof As Boolean = False
    Private _matchedParticleCtr As Int64 = 0
    Private _matchedImagedParticleCtr As Int64 = 0

    Public Sub New(dfw As DataFileWrapper, filePath As String, Optional selectedSet As CytoSet = Nothing)
        _dfw = dfw
        _filePath = filePath
        _selectedSet = selectedSet
        _dataSegmentType = DataSegmentType.ParticleData
        ' With smart triggering the particle data sits in segments of the smart-trigger type, so
        ' those are read instead of plain particle-data segments.
        If (dfw.rawDataFile.MeasurementSettings.SmartTriggeringEnabled) Then
            _dataSegmentType = DataSegmentType.SmartTriggerParticleData
        End If

        ' Index 0 is the first segment of that type. If the file has none, the provider starts at
        ' end of file and GetNext returns False at once.
        Dim segmentInfo = _dfw.rawDataFile.dfi.GetSegmentInfoOfType(_dataSegmentType, 0)
        If segmentInfo Is Nothing Then
            _currentDataSegment = Nothing
            _currentImageSegment = Nothing
            _eof = True
            Return
        End If

        _currentDataSegmentIdx = 0
        _nextDataParticleIdx = 0
        _currentDataSegment = DataFunctions.loadDatafileSegment(_filePath, segmentInfo)
        ' Imaged particles are read only when IIF is enabled and the file holds at least one IIF
        ' segment; otherwise _currentImageSegment stays Nothing and irp is never filled.
        If _dfw.MeasurementSettings.IIFCheck Then
            Dim ImageSegmentInfo = _dfw.rawDataFile.dfi.GetSegmentInfoOfType(DataSegmentType.IIFParticleData, 0)
            If ImageSegmentInfo Is Nothing Then
                _currentImageSegment = Nothing
                Return
            End If
            Dim imageSegment = DataFunctions.loadDatafileSegment(_filePath, ImageSegmentInfo)
            _currentImageSegmentIdx = 0
            _nextImagedParticleIdx = 0
            _currentImageSegment = imageSegment
        End If
    End Sub

    ''' <summary>
    ''' Returns the next particle that passes the filter in rp and, in irp, the imaged particle with
    ''' the same ID if the image cursor is on it; returns False once all data segments are used up.
    ''' </summary>
    Public Function GetNext(ByRef rp As RawParticle, ByRef irp As RawIIFParticle) As Boolean
        Dim particleMatches As Boolean = False
        If _eof Then
            Return False
        End If
        rp = Nothing
        irp = Nothing
        ' Particles that fail the filter are skipped inside this loop, which may cross segment
        ' boundaries; the data index moves forward on every pass, whether or not the particle
        ' matched.
        While (Not particleMatches)
            LoadNextSegmentsIfRequired()
            If _eof Then
                Return False
            End If
            Dim particle = _currentDataSegment.Particles(_nextDataParticleIdx)
            If _selectedSet IsNot Nothing Then
                ' Check whether rp matches
                Dim p As SolraVik.Data.ParticleHandling.Particle = New SolraVik.Data.ParticleHandling.Particle(particle, _dfw.CytoSettings, _dfw.MeasurementSettings, _dfw.MeasurementInfo.MeasurementStart)
                ' The raw particle is wrapped in a Particle built from the file's settings and
                ' measurement start so that the set can test it.
                If _selectedSet.TestSingleParticle(p) Then
                    rp = particle
                    _matchedParticleCtr += 1
                    particleMatches = True
                End If
            Else
                ' No filter set, all particle match
                rp = particle
                _matchedParticleCtr += 1
                particleMatches = True
            End If

            If _currentImageSegment IsNot Nothing Then
                ' Try to keep _currentImageSegment in sync with _currentDataSegment
                If particleMatches AndAlso _currentImageSegment.Particles(_nextImagedParticleIdx).ID = particle.ID Then
                    irp = _currentImageSegment.Particles(_nextImagedParticleIdx)
                    _matchedImagedParticleCtr += 1
                End If
                If _currentImageSegment.Particles(_nextImagedParticleIdx).ID <= particle.ID Then
                    _nextImagedParticleIdx += 1
                End If
            End If
            _nextDataParticleIdx += 1
        End While
        Return True
    End Function

    Public Function Eof() As Boolean
        Return _eof
    End Function

    ''' <summary>
    ''' Counts build up over all GetNext calls; the imaged count includes only matches that were
    ''' paired with an image.
    ''' </summary>
    Public Function GetNumberOfMatchingParticles() As Long
        Return _matchedParticleCtr
    End Function
    Public Function GetNumberOfMatchingImagedParticles() As Long
        Return _matchedImagedParticleCtr
    End Function

    ''' <summary>
    ''' Runs before every particle read. When the data cursor is past its segment, the next segment
    ''' of the same type is loaded, and running out of data segments ends the provider. Image
    ''' segments advance on their own, and running out of them only stops the pairing.
    ''' </summary>
    Private Sub LoadNextSegmentsIfRequired()
        If _eof Then
            Return
        End If
        If _nextDataParticleIdx >= _currentDataSegment.Particles.Count Then
            ' Load next _dataSegment
            Dim segmentInfo = _dfw.rawDataFile.dfi.GetSegmentInfoOfType(_dataSegmentType, _currentDataSegmentIdx + 1)
            If segmentInfo Is Nothing Then
                _currentDataSegment = Nothing
                _currentImageSegment = Nothing
                _eof = True
                Return
            End If
            Dim dataSegment = DataFunctions.loadDatafileSegment(_filePath, segmentInfo)
            _currentDataSegmentIdx += 1
            _nextDataParticleIdx = 0
            _currentDataSegment = dataSegment
        End If
        If _currentImageSegment Is Nothing Then
            Return
        End If

        If _nextImagedParticleIdx >= _currentImageSegment.Particles.Count Then
            ' Load next _imageSegment
            Dim segmentInfo = _dfw.rawDataFile.dfi.GetSegmentInfoOfType(DataSegmentType.IIFParticleData, _currentImageSegmentIdx + 1)
            If segmentInfo Is Nothing Then
                _currentImageSegment = Nothing
                Return
            End If
            Dim imageSegment = DataFunctions.loadDatafileSegment(_filePath, segmentInfo)
            _currentImageSegmentIdx += 1
            _nextImagedParticleIdx = 0
            _currentImageSegment = imageSegment
        End If
    End Sub
End Class
End Namespace
