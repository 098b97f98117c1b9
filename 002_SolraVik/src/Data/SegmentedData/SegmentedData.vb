Imports SolraVik.Data.ParticleHandling

Namespace Data.SegmentedData

''' Kinds of segment in a segmented data file
<Serializable()>
Public Enum DataSegmentType
    DataFileInfo
    ParticleData
    SmartTriggerParticleData
    IIFParticleData
    ' Names the subset export uses for the same two particle kinds
    CytometerParticleData = ParticleData
    TriggeredParticleData = SmartTriggerParticleData
End Enum

''' Base of the segments stored one after another in a segmented data file
<Serializable()>
Public Class DataSegment
    Private ReadOnly _segmentType As DataSegmentType

    Public Sub New(t As DataSegmentType)
        _segmentType = t
    End Sub

    Public ReadOnly Property SegmentType As DataSegmentType
        Get
            Return _segmentType
        End Get
    End Property
End Class

''' Header at offset 0 of a segmented data file: where the DataFile and each segment are
<Serializable()>
Public Class SegmentedDataFileHeader
    Public df_info As SegmentInfo
    Public Segments As New List(Of SegmentInfo)

    ''' <summary>The n-th (0-based) segment of type t, or Nothing when there are fewer.</summary>
    Public Function GetSegmentInfoOfType(t As DataSegmentType, n As Integer) As SegmentInfo
        Return Segments.Where(Function(s) s.Type = t).ElementAtOrDefault(n)
    End Function
End Class

''' Receives the segments of a data file being written
Public Interface IDataSegmentSink
    Sub PushSegment(segment As ParticleDataSegment)
    Sub FlushSegmentsToDisk()
    Sub WriteDataFileInfo(df As DataFile)
    Function FinalizeDataFile() As SegmentedDataFileHeader
    ReadOnly Property FileName As String
    ReadOnly Property Finalizing As Boolean
End Interface

''' <summary>
''' A particle as stored in a segmented file: its raw channel bytes multiplexed sample by sample
''' (sample 0 of every hardware channel, then sample 1, ...), its ID, arrival time and cluster.
''' </summary>
<Serializable()>
Public Class RawParticle
    Private ReadOnly _id As Integer
    Private ReadOnly _data As Byte()
    Private ReadOnly _arrival As DateTime
    Private ReadOnly _clusterId As Integer

    Public Sub New(p As Particle, id As Integer, clusterInfo As Cluster, timeOfArrival As DateTime)
        _id = id
        _data = p.getMultiPlexedByteData()
        _arrival = timeOfArrival
        _clusterId = If(clusterInfo Is Nothing, -1, clusterInfo.ID)
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property TimeOfArrival As DateTime
        Get
            Return _arrival
        End Get
    End Property

    ''' <summary>ID of the cluster the particle was saved in, -1 for none.</summary>
    Public ReadOnly Property ClusterID As Integer
        Get
            Return _clusterId
        End Get
    End Property

    Public ReadOnly Property nBytes As Integer
        Get
            Return _data.Length
        End Get
    End Property

    Public Function getMultiplexedBytes() As Byte()
        Return _data
    End Function
End Class
End Namespace
