Namespace Data.SegmentedData

''' Information about a DataSegment, used to find the segment in the file
<Serializable()>
Public Class SegmentInfo
    Private _offset As Int64
    ''' <summary>
    ''' A length in bytes: the savers store the end position minus the start position of the
    ''' serialized object.
    ''' </summary>
    Private _count As Int64
    Private _type As DataSegmentType

    Public Sub New(offset As Int64, count As Int64, type As DataSegmentType)
        _count = count
        _offset = offset
        _type = type
    End Sub

    Public ReadOnly Property Offset As Int64
        Get
            Return _offset
        End Get
    End Property

    Public ReadOnly Property Count As Int64
        Get
            Return _count
        End Get
    End Property

    Public ReadOnly Property Type As DataSegmentType
        Get
            Return _type
        End Get
    End Property

    ''' <summary>
    ''' Shows only the segment type, not its offset or length.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _type.ToString()
    End Function
End Class
End Namespace
