Imports System.Drawing.Drawing2D
Imports SolraVik.CytoSettings

Namespace Data.ParticleHandling

    ''' <summary>
    ''' The camera image of a particle (kept as its encoded stream) and its processed form: the
    ''' part that differs from the background, cropped out, optionally with a scale bar.
    ''' </summary>
    <Serializable()>
    Public Class CytoImage
        Public Enum CropResultEnum
            NotProcessed
            CropOK
            Failed
            Succeeded = CropOK
        End Enum

        ''' <summary>Brightness difference from the background that counts as particle.</summary>
        Private Const THRESHOLD As Integer = 30
        Private Const MARGIN As Integer = 5

        Private ReadOnly _stream As IO.MemoryStream
        Private ReadOnly _cytoSettings As SolraVikSetting
        <NonSerialized> Private _image As Image
        <NonSerialized> Private _processed As Image
        Private _cropResult As CropResultEnum = CropResultEnum.NotProcessed
        Public Scalebar As Boolean = True

        Public Sub New(imageStream As IO.MemoryStream, cytoSettings As SolraVikSetting)
            _stream = imageStream
            _cytoSettings = cytoSettings
        End Sub

        Public ReadOnly Property ImageStream As IO.MemoryStream
            Get
                Return _stream
            End Get
        End Property

        Public ReadOnly Property Image As Image
            Get
                If _image Is Nothing Then
                    _stream.Position = 0
                    _image = New Bitmap(Drawing.Image.FromStream(_stream))
                End If
                Return _image
            End Get
        End Property

        Public ReadOnly Property IsProcessed As Boolean
            Get
                Return _processed IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property CropResult As CropResultEnum
            Get
                Return _cropResult
            End Get
        End Property

        Private ReadOnly Property MuPerPixel As Double
            Get
                Return If(_cytoSettings IsNot Nothing AndAlso _cytoSettings.iif IsNot Nothing, _cytoSettings.iif.ImageScaleMuPerPixel, 1)
            End Get
        End Property

        ''' <summary>
        ''' The particle cropped out of the image (the whole image when no particle is found), with
        ''' a scale bar when Scalebar is set.
        ''' </summary>
        Public ReadOnly Property ProcessedImage As Image
            Get
                If _processed Is Nothing Then
                    Dim bmp = CType(Image, Bitmap)
                    Dim box = ParticleBounds(bmp, Background())
                    If box.IsEmpty Then
                        _cropResult = CropResultEnum.Failed
                        _processed = New Bitmap(bmp)
                    Else
                        box.Inflate(MARGIN, MARGIN)
                        box.Intersect(New Rectangle(0, 0, bmp.Width, bmp.Height))
                        _cropResult = CropResultEnum.CropOK
                        _processed = bmp.Clone(box, bmp.PixelFormat)
                    End If
                End If
                If Scalebar Then Return AddScalebar(_processed, MuPerPixel)
                Return _processed
            End Get
        End Property

        Public ReadOnly Property FullImageWithScalebar As Image
            Get
                Return AddScalebar(Image, MuPerPixel)
            End Get
        End Property

        Public Sub ClearProcessedImage()
            _processed = Nothing
            _cropResult = CropResultEnum.NotProcessed
        End Sub

        Private Function Background() As Bitmap
            If _cytoSettings Is Nothing OrElse _cytoSettings.iif Is Nothing Then Return Nothing
            Return TryCast(_cytoSettings.iif.Background, Bitmap)
        End Function

        ''' <summary>
        ''' Smallest rectangle holding every pixel whose brightness differs more than THRESHOLD from
        ''' the background (the background image, or else the image's corner pixel).
        ''' </summary>
        Private Shared Function ParticleBounds(bmp As Bitmap, bg As Bitmap) As Rectangle
            If bg IsNot Nothing AndAlso bg.Size <> bmp.Size Then bg = Nothing
            Dim cornerLevel = Brightness(bmp.GetPixel(0, 0))
            Dim minX = Integer.MaxValue, minY = Integer.MaxValue, maxX = -1, maxY = -1
            For y = 0 To bmp.Height - 1
                For x = 0 To bmp.Width - 1
                    Dim level = If(bg Is Nothing, cornerLevel, Brightness(bg.GetPixel(x, y)))
                    If Math.Abs(Brightness(bmp.GetPixel(x, y)) - level) > THRESHOLD Then
                        minX = Math.Min(minX, x) : maxX = Math.Max(maxX, x)
                        minY = Math.Min(minY, y) : maxY = Math.Max(maxY, y)
                    End If
                Next
            Next
            If maxX < 0 Then Return Rectangle.Empty
            Return Rectangle.FromLTRB(minX, minY, maxX + 1, maxY + 1)
        End Function

        Private Shared Function Brightness(c As Color) As Integer
            Return (CInt(c.R) + c.G + c.B) \ 3
        End Function

        ''' <summary>A copy of img with a scale bar in its lower left corner.</summary>
        Public Shared Function AddScalebar(img As Image, muPerPixel As Double) As Image
            Return AddTextInfo(img, True, muPerPixel, False, 0)
        End Function

        ''' <summary>A copy of img with a scale bar and/or the particle ID drawn on it.</summary>
        Public Shared Function AddTextInfo(img As Image, showScalebar As Boolean, muPerPixel As Double, showId As Boolean, id As Integer) As Image
            Dim res As New Bitmap(img.Width, img.Height)
            Using g = Graphics.FromImage(res), f As New Font("Arial", 8)
                g.DrawImage(img, 0, 0, img.Width, img.Height)
                If showScalebar Then DrawScalebar(g, img.Width, 1, muPerPixel, f, 3)
                If showId Then g.DrawString(id.ToString(), f, Brushes.White, 2, 2)
            End Using
            Return res
        End Function

        ''' <summary>
        ''' Draws a scale bar of a round length (1, 2 or 5 times a power of ten µm) about a fifth of
        ''' the image wide at the bottom left of an image of imgWidth pixels shown at zoom.
        ''' </summary>
        Public Shared Sub DrawScalebar(g As Graphics, imgWidth As Integer, zoom As Double, muPerPixel As Double, f As Font, margin As Integer)
            If muPerPixel <= 0 Then Return
            Dim target = imgWidth * muPerPixel / 5
            Dim pow = Math.Pow(10, Math.Floor(Math.Log10(Math.Max(target, 0.001))))
            Dim mu = pow
            For Each m In {2, 5, 10}
                If pow * m <= target Then mu = pow * m
            Next
            Dim len = CSng(mu / muPerPixel * zoom)
            Dim y = CSng(g.VisibleClipBounds.Height - margin - f.Height - 4)
            g.FillRectangle(Brushes.White, margin, y + f.Height + 1, len, 3)
            g.DrawString(String.Format("{0} µm", mu), f, Brushes.White, margin, y)
        End Sub

        ''' <summary>
        ''' The two points (left and right edge, at mid height) spanning the widest extent of the
        ''' particle, taken against the brightness of the corner pixel.
        ''' </summary>
        Public Shared Function getWidthPoints(bmp As Bitmap) As Point()
            Dim box = ParticleBounds(bmp, Nothing)
            If box.IsEmpty Then box = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim y = box.Top + box.Height \ 2
            Return {New Point(box.Left, y), New Point(box.Right - 1, y)}
        End Function
    End Class
End Namespace
