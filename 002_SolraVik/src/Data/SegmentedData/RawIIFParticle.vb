Imports System.Runtime.Serialization
Imports SolraVik.Data.ParticleHandling


Namespace Data.SegmentedData
<Serializable>
Public Class RawIIFParticle
    Inherits RawParticle
    Implements IDeserializationCallback

    Private _ImageStream As IO.MemoryStream

#Region "Serialization"
    Public Sub OnDeserialization(sender As Object) Implements IDeserializationCallback.OnDeserialization
        ' set capacity to new length to reduce size before object becomes immutable
        If _ImageStream IsNot Nothing Then
            _ImageStream.Capacity = CInt(_ImageStream.Length)
        End If
    End Sub
#End Region

    Public Property ImageStream As IO.MemoryStream
        Get
            Return Me._ImageStream
        End Get
        Set(value As IO.MemoryStream)
            Me._ImageStream = value
        End Set
    End Property

    Public Sub New(p As ImagedParticle, clusterInfo As Cluster, TimeOfArrival As DateTime)
        MyBase.New(p, p.ID, clusterInfo, TimeOfArrival)
        _ImageStream = p.ImageHandling.ImageStream
    End Sub
End Class
End Namespace
