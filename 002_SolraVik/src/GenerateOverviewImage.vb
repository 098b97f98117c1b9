' Gathers the images of imaged particles and, once all particles are in, packs them into one
' overview bitmap that is saved to disk. ProcessParticle adds a decorated copy of each
' successfully cropped image to _images. Finish builds the overview from that list, writes it with
' metadata, and disposes the overview and every collected image. Finish therefore has to come
' after all ProcessParticle calls, and the list is empty again afterwards.
Imports System.Drawing.Imaging
Imports SolraVik.Data.ParticleHandling
Imports Utils

''' <summary>
''' Processes a list of particles and generates an overview image
''' </summary>
Public Class GenerateOverviewImage
  Implements IParticleProcessor

  Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

  ReadOnly _pathName As String
  ReadOnly _outputFilename As String
  ReadOnly _showScalebar As Boolean
  ReadOnly _showId As Boolean
  ReadOnly _targetWidth As Integer
  ReadOnly _imgType As Guid
  ''' <summary>
  ''' Owned by this processor and disposed in Finish.
  ''' </summary>
  ReadOnly _images As List(Of Image)
  Private ReadOnly _origPath As String
  ReadOnly _measurementStart As DateTime

  Public Sub New(
      pathName As String,
      outFilename As String,
      imgType As Guid,
      showScalebar As Boolean,
      showId As Boolean,
      targetWidth As Integer,
      origFilePath As String, measurementStart As DateTime)

    _pathName = pathName
    _outputFilename = outFilename
    _showScalebar = showScalebar
    _showId = showId
    _targetWidth = targetWidth
    _imgType = imgType
    _images = New List(Of Image)()
    _origPath = origFilePath
    _measurementStart = measurementStart
  End Sub

#If True Then
#Region "IParticleProcessor Implementation"
  Public Sub ProcessParticle(p As ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
    ' Particles without an image are skipped.
    If p.hasImage Then
      ' The cast relies on hasImage being set only on ImagedParticle instances.
      Dim ip As ImagedParticle = DirectCast(p, ImagedParticle)
      'Check scalebar variable
      Dim showScalebar = ip.ImageHandling.Scalebar
      ' The particle's own Scalebar flag is turned off while its image is produced, and restored
      ' in Finally even when processing fails. The scale bar drawn here is therefore decided by
      ' _showScalebar through AddTextInfo.
      ip.ImageHandling.Scalebar = False

      Try
        Dim im As Image = ip.ProcessedImage
        'Add scalebar/id.
        im = CytoImage.AddTextInfo(im, _showScalebar, ip.CytoSettings.iif.ImageScaleMuPerPixel, _showId, ip.ID)
        ' Only images whose crop succeeded go into the overview.
        If ip.ImageHandling.CropResult = CytoImage.CropResultEnum.CropOK Then
          _images.Add(im)
        End If
      Catch ex As Exception
        ' A failing particle is logged and left out, and processing of later particles continues.
        _log.Error(String.Format("Could not process image from particle '{0}'", ip.ID), ex)
      Finally
        ip.ImageHandling.Scalebar = showScalebar
      End Try
    End If
  End Sub

  Public Sub Finish() Implements IParticleProcessor.Finish
    Dim overviewImage = GenerateOverview()
    If overviewImage Is Nothing Then
      ' With no usable images, an empty placeholder image is saved instead, so an output file is
      ' always written.
      overviewImage = My.Resources.EmptyImage
    End If
    ' The file extension is derived from the image format GUID, which also selects the encoder
    ' below.
    Dim fn = IO.Path.Combine(_pathName, _outputFilename & UImage.ExtensionForType(_imgType))
    SaveOverviewImageToDisk(overviewImage, fn, New ImageFormat(_imgType))
    overviewImage.Dispose()
    For Each im In _images
      im.Dispose()
    Next
    _images.Clear()
  End Sub
#End Region
#End If



  Private Sub SaveOverviewImageToDisk(img As Image, filename As String, format As ImageFormat)
    Dim description = New List(Of Tuple(Of String, String))()
    description.Add(Tuple.Create("Datafile", _origPath))
    ' The "o" format writes the start time in round-trip ISO 8601 form.
    description.Add(Tuple.Create("Date", _measurementStart.ToString("o")))
    description.Add(Tuple.Create("Process", "Overiew Image"))
    Dim imgDescr As String = String.Format("{0} - {1}", IO.Path.GetFileName(_origPath), "Overview")
    ' The cast requires the image to be a Bitmap.
    UImage.SaveToDisk(CType(img, Bitmap), filename, format, "CytoClus", imgDescr, _measurementStart, description)
  End Sub
  ''' <summary>
  ''' Creates an overview image from the given list of images. 
  ''' </summary>
  ''' <returns>Overview image or Nothing if there is nothing to show</returns>
  Private Function GenerateOverview() As Image
    ' Returns Nothing when no image was collected, and Finish replaces that with the placeholder.
    If _images Is Nothing OrElse _images.Count = 0 Then
      Return Nothing
    End If

    Dim nrOfUsets As Integer = _images.Count
    'Sort list of images on maximum dimension.
    Dim orderedImages = _images.OrderByDescending(Function(im) If(im.Width > im.Height, im.Width, im.Height)).ToList()

    'Create new bitmap with correct size and generate nodes
    Dim blockInfo = ImagePacking.GeneratePacking(orderedImages, _targetWidth)
    ' The images were sorted by their larger side, largest first, before packing: a 30x80 image
    ' ranks as 80, ahead of a 60x50 image at 60. The bitmap takes the width and height the packing
    ' computed for _targetWidth and has no alpha channel.
    Dim bmp = New Bitmap(blockInfo.Width, blockInfo.Height, Drawing.Imaging.PixelFormat.Format24bppRgb)

    'Draw images in the bitmap
    ImagePacking.DrawNodes(bmp, blockInfo)

    ' The caller owns and disposes the returned bitmap.
    Return bmp
  End Function


End Class
