Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

''' <summary>
''' Utillity class for working with bitmap images
''' </summary>
Public Class UImage

    ''' <summary>
    ''' Cannot be instantiated; all members are Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Saves a bitmap to disk.
    ''' </summary>
    ''' <param name="bmp">The image to save</param>
    ''' <param name="filepath">The name of the saved file</param>
    ''' <param name="format">the image format</param>
    ''' <param name="application">The creating application (stored in metadata)</param>
    ''' <param name="title">The title (stored in metadata)</param>
    ''' <param name="fileDate">The file date (stored in metadata)</param>
    ''' <param name="properties">optional list of metadata properties to store</param>
    ''' <exception cref="NotSupportedException">Unsupported file format. Supported formats:
    ''' Jpeg, Gif, Bmp, Tiff, Png</exception>
    Public Shared Sub SaveToDisk(ByVal bmp As Bitmap, ByVal filepath As String,
                                 ByVal format As ImageFormat,
                                 ByVal application As String, ByVal title As String,
                                 ByVal fileDate As DateTime, Optional ByVal properties As List(Of Tuple(Of String, String)) = Nothing)
        ' File.Create creates or truncates the file before any format check, so an unsupported
        ' image or pixel format leaves it empty.
        Using str As FileStream = File.Create(filepath)
            SaveToStream(bmp, format, application, title, fileDate, str, properties)
        End Using
    End Sub

    ''' <summary>
    ''' Saves a bitmap to a stream
    ''' </summary>
    ''' <param name="bmp">The bitmap to save</param>
    ''' <param name="format">the image format</param>
    ''' <param name="application">The creating application (stored in metadata)</param>
    ''' <param name="title">The title (stored in metadata)</param>
    ''' <param name="fileDate">The file date (stored in metadata)</param>
    ''' <param name="str">The stream</param>
    ''' <param name="properties">optional list of metadata properties to store</param>
    ''' <exception cref="NotSupportedException">Unsupported file format. Supported formats:
    ''' Jpeg, Gif, Bmp, Tiff, Png</exception>
    Public Shared Sub SaveToStream(ByVal bmp As Bitmap, ByVal format As ImageFormat,
                                   ByVal application As String, ByVal title As String,
                                   ByVal fileDate As DateTime, ByVal str As Stream,
                                   Optional ByVal properties As List(Of Tuple(Of String, String)) = Nothing)
        ' The pixel format is converted first, so an unsupported pixel format throws before the
        ' image format is checked. Only encoder.Save writes to str, and the stream is left open
        ' for the caller.
        Dim bmpSource As BitmapSource = BmpToBmpSource(bmp)
        Dim metadata As BitmapMetadata = CreateBitmapMetadata(format, application, title, fileDate, properties)
        ' No thumbnail and no color contexts are attached.
        Dim frame As BitmapFrame = BitmapFrame.Create(bmpSource, Nothing, metadata, Nothing)
        Dim encoder As BitmapEncoder = CreateEncoder(format)
        encoder.Frames.Add(frame)
        encoder.Save(str)
    End Sub

    Private Shared Function CreateBitmapMetadata(ByVal format As ImageFormat,
            ByVal application As String, ByVal title As String,
            ByVal fileDate As DateTime, Optional ByVal properties As List(Of Tuple(Of String, String)) = Nothing) As BitmapMetadata

        ' Each property becomes one "key: value" line ending in a newline. ("Run","3") and
        ' ("Mode","A") give "Run: 3" and "Mode: A" on two lines. Without properties the comment is
        ' empty.
        Dim sb As New System.Text.StringBuilder()
        If Not properties Is Nothing Then
            For Each prop As Tuple(Of String, String) In properties
                sb.AppendFormat("{0}: {1}{2}", prop.Item1, prop.Item2, System.Environment.NewLine)
            Next
        End If
        Dim comment As String = sb.ToString()

        If format.Equals(ImageFormat.Jpeg) Then
            'jpeg is tagged
            Dim metadata = New BitmapMetadata("jpg")
            metadata.ApplicationName = application
            metadata.Title = title
            metadata.Comment = comment
            ' "o" is the round-trip ISO 8601 form, keeping fractional seconds and the kind of the
            ' DateTime.
            metadata.DateTaken = fileDate.ToString("o")
            'NOTE: file creation date will be when the file is saved!
            Return metadata
        ElseIf format.Equals(ImageFormat.Png) Then
            'png is tagged with text fields
            Dim metadata = New BitmapMetadata("png")
            metadata.DateTaken = fileDate.ToString("o")
            ' Each Keyword shares its index with its TextEntry. No index addresses the first iTXt
            ' chunk, [1] the second and [2] the third.
            metadata.SetQuery("/iTXt/Keyword", "Title".ToCharArray())
            metadata.SetQuery("/iTXt/TextEntry", title)
            metadata.SetQuery("/[1]iTXt/Keyword", "Software".ToCharArray())
            metadata.SetQuery("/[1]iTXt/TextEntry", application)
            metadata.SetQuery("/[2]iTXt/Keyword", "Comment".ToCharArray())
            metadata.SetQuery("/[2]iTXt/TextEntry", comment)
            'NOTE: file creation date will be when the file is saved!
            Return metadata
        ElseIf format.Equals(ImageFormat.Gif) Then
            'gif supports a restricted subset of exif properties
            Return New BitmapMetadata("gif")
        ElseIf format.Equals(ImageFormat.Tiff) Then
            'tiff is tagged
            Dim metadata = New BitmapMetadata("tiff")
            metadata.ApplicationName = application
            metadata.Title = title
            metadata.Comment = comment
            metadata.DateTaken = fileDate.ToString("o")
            Return metadata
        ElseIf format.Equals(ImageFormat.Bmp) Then
            ' As with gif, the application, title, date and properties are not stored.
            Return New BitmapMetadata("bmp")
        End If
        ' Emf, Wmf, Icon and any other format end here. ImageFormat.Equals compares the format
        ' Guid.
        Throw New NotSupportedException(String.Format("Requested image format: '{0}' is not supported", format.ToString()))
    End Function

    Private Shared Function CreateEncoder(ByVal format As ImageFormat) As BitmapEncoder
        If format.Equals(ImageFormat.Jpeg) Then
            ' QualityLevel ranges from 1 to 100.
            Return New JpegBitmapEncoder() With {
                .QualityLevel = 95
            }
        ElseIf format.Equals(ImageFormat.Png) Then
            Return New PngBitmapEncoder()
        ElseIf format.Equals(ImageFormat.Gif) Then
            Return New GifBitmapEncoder()
        ElseIf format.Equals(ImageFormat.Tiff) Then
            Return New TiffBitmapEncoder()
        ElseIf format.Equals(ImageFormat.Bmp) Then
            Return New BmpBitmapEncoder()
        End If
        Throw New NotSupportedException(String.Format("Requested image format: '{0}' is not supported", format.ToString()))
    End Function

    ''' <summary>
    ''' The bitmap is locked in its own pixel format, so no conversion happens and its layout and
    ''' stride are passed to WPF as they are.
    ''' </summary>
    Private Shared Function BmpToBmpSource(ByVal bmp As Bitmap) As BitmapSource
        'lock the bitmap to access the raw data
        Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, bmp.PixelFormat)

        ' BitmapSource.Create copies the pixels before Finally unlocks them, so the result stays
        ' valid. The buffer size is Stride * Height: a 100 x 50 Format24bppRgb bitmap has stride
        ' 300 and needs 15000 bytes.
        Try
            'convert to BitmapSource
            Return BitmapSource.Create(bmpData.Width, bmpData.Height, bmp.HorizontalResolution, bmp.VerticalResolution,
                PixelFormatConversion(bmp.PixelFormat), CreatePalette(bmp), bmpData.Scan0, bmpData.Stride * bmpData.Height, bmpData.Stride)
        Finally
            bmp.UnlockBits(bmpData)
        End Try
    End Function

    Private Shared Function CreatePalette(ByVal bmp As Bitmap) As BitmapPalette
        Dim entries As System.Drawing.Color() = bmp.Palette.Entries
        If entries.Length = 0 Then Return Nothing
        Dim colors As New List(Of System.Windows.Media.Color)(entries.Length)
        For Each c As System.Drawing.Color In entries
            colors.Add(System.Windows.Media.Color.FromArgb(c.A, c.R, c.G, c.B))
        Next
        Return New BitmapPalette(colors)
    End Function

    ''' <summary>
    ''' Convert the GDI+ pixel format to the corresponding WPF pixel format
    ''' </summary>
    Private Shared Function PixelFormatConversion(ByVal fmt As System.Drawing.Imaging.PixelFormat) As System.Windows.Media.PixelFormat
        ' Any GDI+ format not listed here, such as Format16bppArgb1555, throws
        ' NotSupportedException.
        Select Case fmt
            Case System.Drawing.Imaging.PixelFormat.Format16bppRgb555
                Return PixelFormats.Bgr555
            Case System.Drawing.Imaging.PixelFormat.Format16bppRgb565
                Return PixelFormats.Bgr565
            Case System.Drawing.Imaging.PixelFormat.Format24bppRgb
                Return PixelFormats.Bgr24
            Case System.Drawing.Imaging.PixelFormat.Format32bppRgb
                Return PixelFormats.Bgr32
            Case System.Drawing.Imaging.PixelFormat.Format1bppIndexed
                Return PixelFormats.Indexed1
            Case System.Drawing.Imaging.PixelFormat.Format4bppIndexed
                Return PixelFormats.Indexed4
            Case System.Drawing.Imaging.PixelFormat.Format8bppIndexed
                Return PixelFormats.Indexed8
            Case System.Drawing.Imaging.PixelFormat.Format32bppPArgb
                Return PixelFormats.Pbgra32
            Case System.Drawing.Imaging.PixelFormat.Format16bppGrayScale
                Return PixelFormats.Gray16
            Case System.Drawing.Imaging.PixelFormat.Format48bppRgb
                Return PixelFormats.Rgb48
            Case System.Drawing.Imaging.PixelFormat.Format64bppPArgb
                Return PixelFormats.Prgba64
            Case System.Drawing.Imaging.PixelFormat.Format32bppArgb
                Return PixelFormats.Bgra32
            Case System.Drawing.Imaging.PixelFormat.Format64bppArgb
                Return PixelFormats.Rgba64
            Case Else
                Throw New NotSupportedException(String.Format("Unsupported PixelFormat: {0}", fmt.ToString()))
        End Select
    End Function

    'helper function
    ''' <summary>
    ''' Returns the default extension for the specified file type
    ''' </summary>
    ''' <param name="fileTypeGuid">A GUID representing the filetype</param>
    ''' <returns>The extension of the filetype</returns>
    Public Shared Function ExtensionForType(ByVal fileTypeGuid As Guid) As String
        ' Emf and Wmf get extensions here even though SaveToStream cannot write them. An unknown
        ' Guid throws a plain Exception, not NotSupportedException.
        If fileTypeGuid = ImageFormat.Jpeg.Guid Then
            Return ".jpg"
        ElseIf fileTypeGuid = ImageFormat.Emf.Guid Then
            Return ".emf"
        ElseIf fileTypeGuid = ImageFormat.Bmp.Guid Then
            Return ".bmp"
        ElseIf fileTypeGuid = ImageFormat.Wmf.Guid Then
            Return ".wmf"
        ElseIf fileTypeGuid = ImageFormat.Gif.Guid Then
            Return ".gif"
        ElseIf fileTypeGuid = ImageFormat.Png.Guid Then
            Return ".png"
        ElseIf fileTypeGuid = ImageFormat.Tiff.Guid Then
            Return ".tif"
        End If
        Throw New Exception(String.Format("Unsupported filetype: '{0}'", fileTypeGuid))
    End Function

    ''' <summary>
    ''' Returns the default extension for the specified file type
    ''' </summary>
    ''' <param name="fileType">An Imaging.ImageFormat type</param>
    ''' <returns>The extension of the filetype</returns>
    Public Shared Function ExtensionForType(ByVal fileType As ImageFormat) As String
        ' This gives the same mapping as the Guid overload; ImageFormat.Equals also compares by
        ' Guid, so both overloads agree.
        If fileType.Equals(ImageFormat.Jpeg) Then
            Return ".jpg"
        ElseIf fileType.Equals(ImageFormat.Emf) Then
            Return ".emf"
        ElseIf fileType.Equals(ImageFormat.Bmp) Then
            Return ".bmp"
        ElseIf fileType.Equals(ImageFormat.Wmf) Then
            Return ".wmf"
        ElseIf fileType.Equals(ImageFormat.Gif) Then
            Return ".gif"
        ElseIf fileType.Equals(ImageFormat.Png) Then
            Return ".png"
        ElseIf fileType.Equals(ImageFormat.Tiff) Then
            Return ".tif"
        End If
        Throw New Exception(String.Format("Unsupported filetype: '{0}'", fileType))
    End Function

    Private Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' An icon of the bitmap that owns its own handle. The handle GetHicon makes is destroyed on
    ''' Windows; elsewhere it is no Windows icon handle.
    ''' </summary>
    Public Shared Function IconFromBitmap(ByVal bmp As Bitmap) As Icon
        Dim hIcon As IntPtr = bmp.GetHicon()
        Try
            Return CType(Icon.FromHandle(hIcon).Clone(), Icon)
        Finally
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
        End Try
    End Function
End Class
