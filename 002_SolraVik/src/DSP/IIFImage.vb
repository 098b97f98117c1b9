Namespace DSP
<Serializable()> Public Class IIFImage
    Private ImageData As Object
    Public Property ImageStreamData() As System.IO.MemoryStream
        Get
            Try
                ' ImageData holds either a MemoryStream or an Image. An Image makes DirectCast
                ' throw, which leads to JPEG encoding.
                Return DirectCast(ImageData, System.IO.MemoryStream)
            Catch ex As Exception
                Dim imgIIFdata As System.Drawing.Image = ImageData
                Dim ms As New System.IO.MemoryStream()
                ' Encodes into a new stream on every read.
                imgIIFdata.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                Return ms
            End Try
        End Get
        Set(ByVal value As System.IO.MemoryStream)
            ImageData = value
        End Set
    End Property
    Public ID As Integer
    Public time As DateTime
End Class
End Namespace
