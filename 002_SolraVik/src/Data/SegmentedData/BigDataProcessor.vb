Namespace Data.SegmentedData
''' <summary>
''' Buffers raw particles and hands them to the sink in segments with a fixed number of particles;
''' writeRemaindertoPBuf pushes the last, partial segment.
''' </summary>
Public Class BigDataProcessor
    Private _segmentSink As IDataSegmentSink
    Private _type As DataSegmentType
    Private _databuffer As List(Of RawParticle)
    Private _maxParticlesPerSegment As Integer
    Private _byteCounter As Int64 = 0
    Private _particleCounter As Integer = 0

    Public Sub New(type As DataSegmentType, maxSegmentSize As Integer, segmentSink As IDataSegmentSink)
        Me._segmentSink = segmentSink
        Me._type = type
        Me._databuffer = New List(Of RawParticle)()
        Me._maxParticlesPerSegment = maxSegmentSize
    End Sub

    Public Sub add(p As RawParticle)
        _databuffer.Add(p)
        Threading.Interlocked.Increment(_particleCounter)
        _byteCounter += p.nBytes
        ' With maxSegmentSize 1000, the 1000th add pushes a full segment. The list itself goes
        ' into the segment and a new list is started, so the pushed segment is not changed by
        ' later adds.
        If _databuffer.Count >= _maxParticlesPerSegment Then
            Dim segment As New ParticleDataSegment(_type)
            segment.Particles = _databuffer
            _databuffer = New List(Of RawParticle)()
            _segmentSink.PushSegment(segment)
        End If
    End Sub

    ''' <summary>
    ''' Must be called after the last add, or the fewer than maxSegmentSize particles still buffered
    ''' never reach the sink; an empty buffer pushes nothing.
    ''' </summary>
    Public Sub writeRemaindertoPBuf()
        If _databuffer.Count > 0 Then
            Dim segment As New ParticleDataSegment(_type)
            segment.Particles = _databuffer
            _databuffer = New List(Of RawParticle)()
            _segmentSink.PushSegment(segment)
        End If
    End Sub

    Public ReadOnly Property ByteCounter As Int64
        Get
            Return _byteCounter
        End Get
    End Property

    Public ReadOnly Property ParticleCounter As Integer
        Get
            Return _particleCounter
        End Get
    End Property
End Class
End Namespace
