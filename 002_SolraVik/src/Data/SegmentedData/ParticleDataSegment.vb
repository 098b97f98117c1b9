Imports SolraVik.Data.ParticleHandling

Namespace Data.SegmentedData

''' Segment containing a list of RawParticles
<Serializable()>
Public Class ParticleDataSegment
    Inherits DataSegment

    Private _particles As List(Of RawParticle)

    Public Sub New(t As DataSegmentType)
        MyBase.New(t)
        _particles = New List(Of RawParticle)
    End Sub

    ''' <summary>
    ''' Appends to the existing list, whereas the Particles setter replaces it.
    ''' </summary>
    Sub add(p As List(Of RawParticle))
        _particles.AddRange(p)
    End Sub

    Public Property Particles As List(Of RawParticle)
        Get
            Return _particles
        End Get
        Set(value As List(Of RawParticle))
            _particles = value
        End Set
    End Property

    ''' <summary>
    ''' Joins each particle's multiplexed bytes in list order into one List(Of Byte); since no
    ''' return type is declared, the result comes back as Object.
    ''' </summary>
    Public Function getMultiplexedBytes()
        Dim bytes As List(Of Byte) = New List(Of Byte)()
        For i = 0 To _particles.Count - 1
            bytes.AddRange(_particles.Item(i).getMultiplexedBytes())
        Next

        Return bytes
    End Function

End Class
End Namespace
