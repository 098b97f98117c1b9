Imports Plot3d
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

''' <summary>
''' Dialog that renders the given graph panes as images, at on-screen size or at a custom size in
''' cm, and saves one file or a prefixed batch. Plot properties edited in the grid are applied to
''' the first pane and shown in the preview.
''' </summary>
Public Class dlgExportImages

    ''' <summary>
    ''' Copies the bits of an enhanced metafile in the specified buffer.
    '''
    ''' Locates the handle to an Enhanced Metafile. If successful, copies the metafile bits to the
    ''' buffer you provided in the parameters and returns the size of the metafile.
    ''' </summary>
    ''' <param name="hemf">Locates the handle to enhanced metafile.</param>
    ''' <param name="cbBuffer">Specifies the size, in bytes, of the
    ''' buffer to receive the data.</param>
    ''' <param name="lpbBuffer">Points to a buffer to receive the metafile data.
    ''' The buffer must be sufficiently large to contain the data. If this parameter
    ''' is NULL, the function returns the size required for the buffer.</param>
    '''<returns>If the lpbBuffer parameter is NULL, the return value is the size of the
    ''' Enhanced Metafile, in bytes. 
    ''' If the function succeeds, it returns the size of the Enhanced Metafile.
    ''' If the function fails, it returns zero (0)</returns>
    Declare Function GetEnhMetaFileBits Lib "gdi32" (ByVal hemf As Integer, ByVal cbBuffer As Integer, ByVal lpbBuffer As Byte()) As Integer

    ''' <summary>
    ''' Converts an enhanced metafile to Windows metafile bits; with a Nothing buffer it returns the
    ''' size needed.
    ''' </summary>
    Declare Function GdipEmfToWmfBits Lib "gdiplus" (ByVal hEmf As IntPtr, ByVal cbData16 As Integer, ByVal pData16 As Byte(), ByVal iMapMode As Integer, ByVal eFlags As Integer) As Integer
    Const MM_ANISOTROPIC As Integer = 8
    Const EmfToWmfBitsFlagsIncludePlaceable As Integer = 2

    ''' <summary>
    ''' Inches per centimetre, about 0.3937. Pixels = cm * DPI * cm2inch, so 15 cm at 300 DPI gives
    ''' about 1772 px.
    ''' </summary>
    Const cm2inch As Single = 1 / 2.54

    Private WithEvents _ImageExportSettings As New imageExportPrefs
    Private WithEvents _properties As PlotProperties

    ''' <summary>
    ''' Stays False until Load has copied the stored sizes into the numerics, so those assignments
    ''' neither select custom size nor render a preview.
    ''' </summary>
    Private _eventsenabled As Boolean = False
    Private _ListOfGraphPanes As List(Of ZedGraph.GraphPane)
    Private _sfn As String
    Private _AspectRatio As Single

    ''' <summary>
    ''' The aspect ratio stays 0 when the list is Nothing or empty, and that turns off ratio locking
    ''' in the size handlers.
    ''' </summary>
    Public Sub New(ListOfGraphPanes As List(Of ZedGraph.GraphPane), properties As PlotProperties, SuggestedFileName As String)
        InitializeComponent()
        _ListOfGraphPanes = ListOfGraphPanes
        _sfn = SuggestedFileName
        If _ListOfGraphPanes IsNot Nothing AndAlso _ListOfGraphPanes.Count > 0 Then
            ' Width over height of the first pane, e.g. a 640 x 480 rect gives 1.333. Every pane
            ' in a batch uses this ratio.
            _AspectRatio = _ListOfGraphPanes(0).Rect.Width / _ListOfGraphPanes(0).Rect.Height
        End If
        _properties = properties
        PropertyGrid.SelectedObject = _properties
    End Sub

    Public Sub New(graph As ZedGraph.GraphPane, properties As PlotProperties, SuggestedFileName As String)
        InitializeComponent()
        _ListOfGraphPanes = New List(Of ZedGraph.GraphPane)
        _ListOfGraphPanes.Add(graph)
        _sfn = SuggestedFileName
        If _ListOfGraphPanes IsNot Nothing AndAlso _ListOfGraphPanes.Count > 0 Then
            _AspectRatio = _ListOfGraphPanes(0).Rect.Width / _ListOfGraphPanes(0).Rect.Height
        End If
        _properties = properties
        PropertyGrid.SelectedObject = _properties
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            If _ListOfGraphPanes IsNot Nothing Then
                ' A single pane goes through a save dialog with a file name. Several panes go
                ' through a prefix dialog.
                If _ListOfGraphPanes.Count = 1 Then 'One single image
                    If Not btnCustom.Checked Then
                        Me.saveImageAs(_ListOfGraphPanes(0).GetImage(), _sfn)
                    Else
                        ' Pixel size comes from the cm settings and the export DPI. These settings
                        ' are refreshed only in UpdatePreviewImage, so the last preview decides
                        ' the saved size.
                        Me.saveImageAs(_ListOfGraphPanes(0).GetImage(_ImageExportSettings.ImageWidth * _ImageExportSettings.ImageDPI * cm2inch, _ImageExportSettings.ImageHeight * _ImageExportSettings.ImageDPI * cm2inch, _ImageExportSettings.ImageDPI), _sfn)
                    End If
                ElseIf _ListOfGraphPanes.Count > 1 Then 'Multiple images
                    Dim ImageList As New List(Of Drawing.Image)
                    Dim SuggestedList As New List(Of String)
                    For i = 0 To _ListOfGraphPanes.Count - 1
                        If Not btnCustom.Checked Then
                            ImageList.Add(_ListOfGraphPanes(i).GetImage())
                        Else
                            ImageList.Add(_ListOfGraphPanes(i).GetImage(_ImageExportSettings.ImageWidth * _ImageExportSettings.ImageDPI * cm2inch, _ImageExportSettings.ImageHeight * _ImageExportSettings.ImageDPI * cm2inch, _ImageExportSettings.ImageDPI))
                        End If
                        ' Tag supplies the file name. Panes with equal tags produce the same file
                        ' name, so the later image replaces the earlier one.
                        SuggestedList.Add("particle_" & _ListOfGraphPanes(i).Tag)
                    Next
                    Me.saveImagesAs(ImageList, SuggestedList)
                End If


            End If
        Catch ex As Exception
            ' Both save routines catch their own exceptions, so this mainly reports failures while
            ' rendering the images.
            MsgBox("An error occurred. Please check the entered values and whether the specified file(s) might be in use.", vbExclamation, "Error")
        End Try
        Me.Close()
    End Sub

    Private Sub numHeight_ValueChanged(sender As Object, e As EventArgs) Handles numHeight.ValueChanged
        If _eventsenabled Then
            btnCustom.Checked = True
            ' ImageIndex 1 is the linked icon and means the ratio is locked. The click handler
            ' toggles it between 0 and 1.
            If Not _AspectRatio = 0.0 And cmdKeepAspectRatio.ImageIndex = 1 Then 'Need to conserve aspect ratio
                ' The derived width is kept within the numeric's range, since setting Value outside
                ' it throws. Setting it also runs numWidth_ValueChanged again.
                numWidth.Value = Math.Max(numWidth.Minimum, Math.Min(numWidth.Maximum, CDec(_AspectRatio * numHeight.Value)))
            End If
            UpdatePreviewImage()
        End If
    End Sub

    Private Sub numWidth_ValueChanged(sender As Object, e As EventArgs) Handles numWidth.ValueChanged
        If _eventsenabled Then
            btnCustom.Checked = True
            If Not _AspectRatio = 0.0 And cmdKeepAspectRatio.ImageIndex = 1 Then 'Need to conserve aspect ratio
                ' The derived height is kept within the numeric's range as well. Setting it runs
                ' numHeight_ValueChanged again.
                numHeight.Value = Math.Max(numHeight.Minimum, Math.Min(numHeight.Maximum, CDec((1 / _AspectRatio) * numWidth.Value)))
            End If
            UpdatePreviewImage()
        End If
    End Sub

    ''' <summary>
    ''' btnDefault and btnCustom share a group box, so checking either one raises
    ''' btnDefault.CheckedChanged and refreshes the preview.
    ''' </summary>
    Private Sub UpdatePreviewImage() Handles btnDefault.CheckedChanged, PropertyGrid.PropertyValueChanged
        If _eventsenabled AndAlso (_ListOfGraphPanes IsNot Nothing) AndAlso (_ListOfGraphPanes.Count <> 0) Then
            ' Used only for the screen DPI.
            Dim g As Graphics = Me.CreateGraphics()
            _ImageExportSettings.ImageHeight = numHeight.Value
            _ImageExportSettings.ImageWidth = numWidth.Value

            ' Only the first pane gets the property grid settings at this point.
            _properties.ApplySettingsToGraphPane(_ListOfGraphPanes(0))
            Dim oldPreview As Drawing.Image = imgPreview.Image

            If Not btnCustom.Checked Then
                imgPreview.Image = _ListOfGraphPanes(0).GetImage()
            Else
                ' The preview uses screen DPI, not export DPI, so it shows roughly the physical
                ' size. For example, 10 cm at 96 DPI is about 378 px.
                imgPreview.Image = _ListOfGraphPanes(0).GetImage(_ImageExportSettings.ImageWidth * g.DpiX * cm2inch, _ImageExportSettings.ImageHeight * g.DpiY * cm2inch, g.DpiY)
            End If
            ' Sizing the box to the image lets the AutoScroll panel scroll over large previews.
            imgPreview.Size = imgPreview.Image.Size
            If oldPreview IsNot Nothing Then oldPreview.Dispose()
            g.Dispose()
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgImageSpecs_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The stored sizes must lie within the numerics' range of 2 to 30, or these assignments
        ' throw.
        numHeight.Value = _ImageExportSettings.ImageHeight
        numWidth.Value = _ImageExportSettings.ImageWidth
        ' Enabled only after the values are set, then one preview is drawn explicitly.
        _eventsenabled = True
        UpdatePreviewImage()
    End Sub


    Sub saveImageAs(im As Drawing.Image, sfn As String)

        ' Repeats only after an InvalidOperationException, each time with a repaired name. Every
        ' other path exits after one attempt.
        Do
            Try
                Dim SaveAsDialog As New SaveFileDialog()

                Dim x As ImageFormat = ImageFormat.Jpeg 'Set default 'save as' encoding
                Dim strFilter As String

                'Set defaults for JPEG encoding
                If My.Settings.lastImageSavePath IsNot Nothing Then
                    SaveAsDialog.InitialDirectory = My.Settings.lastImageSavePath
                Else
                    SaveAsDialog.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\My SolraVik"
                End If
                Dim encode As ImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
                Dim eps As New EncoderParameters(2)
                eps.Param(0) = New EncoderParameter(Encoder.Quality, 95)
                eps.Param(1) = New EncoderParameter(Encoder.ColorDepth, 8) 'Assume 8 bits per color

                SaveAsDialog.AddExtension = True

                ' Add WMF and EMF to the standard Bitmap filters
                strFilter = "JPEG image|*.jpg|Enhanced metafile|*.emf|Windows bitmap|*.bmp|Windows metafile|*.wmf" &
                            "|Graphics interchange format|*.gif|Portable Network Graphic|*.png|Tagged image file format|*.tif"

                SaveAsDialog.FileName = sfn
                SaveAsDialog.Filter = strFilter
                ' FilterIndex is 1-based, so 6 selects PNG.
                SaveAsDialog.FilterIndex = 6

                If SaveAsDialog.ShowDialog = DialogResult.OK Then
                    ' These cases must follow the order of strFilter.
                    Select Case SaveAsDialog.FilterIndex
                        Case 1
                            x = ImageFormat.Jpeg
                        Case 2
                            x = ImageFormat.Emf
                        Case 3
                            x = ImageFormat.Bmp
                        Case 4
                            x = ImageFormat.Wmf
                        Case 5
                            x = ImageFormat.Gif
                        Case 6
                            x = ImageFormat.Png
                        Case 7
                            x = ImageFormat.Tiff
                    End Select

                    ' Only JPEG goes through the codec with quality and colour depth parameters.
                    If SaveAsDialog.FilterIndex = 1 Then
                        im.Save(SaveAsDialog.FileName, encode, eps)
                    Else
                        saveImage(im, SaveAsDialog.FileName, x)
                    End If
                End If
            Catch exi As InvalidOperationException
                If InStr(sfn, "/") Then
                    ' For example, "a/b" becomes "a over b".
                    sfn = Replace(sfn, "/", " over ") 'for invisible chars we get backslashes in file names...
                Else
                    sfn = InputBox("Please enter a name for this figure without illegal characters.", "Specify file name", sfn)
                End If
                Continue Do
            Catch ex As Exception
                MsgBox("The image could not be saved. Please check whether the specified file might be in use or the folder can be written.", vbExclamation, "Error")
                Exit Do
            End Try
            Exit Do
        Loop
    End Sub

    Sub saveImagesAs(imgs As List(Of Drawing.Image), sfn As List(Of String))

        Try
            Dim SaveAsDialog As New SaveFileDialog()
            Dim x As ImageFormat = ImageFormat.Jpeg 'Set default 'save as' encoding
            Dim strFilter As String

            'Set defaults for JPEG encoding.
            Dim encode As ImageCodecInfo = GetEncoder(ImageFormat.Jpeg)
            Dim enc As System.Drawing.Imaging.Encoder = System.Drawing.Imaging.Encoder.Quality
            Dim eps As New EncoderParameters(1)
            Dim ep As New EncoderParameter(enc, 95)
            eps.Param(0) = ep
            SaveAsDialog.InitialDirectory = My.Settings.lastImageSavePath
            SaveAsDialog.AddExtension = True

            ' Add WMF and EMF to the standard Bitmap filters
            strFilter = "JPEG image|*.jpg|Enhanced metafile|*.emf|Windows bitmap|*.bmp|Windows metafile|*.wmf" &
                        "|Graphics interchange format|*.gif|Portable Network Graphic|*.png|Tagged image file format|*.tif"

            SaveAsDialog.Title = "Choose a location and prefix for the images"
            ' Left empty so the user types a prefix rather than a file name.
            SaveAsDialog.FileName = "" 'Leave blank for batch export
            SaveAsDialog.Filter = strFilter
            SaveAsDialog.FilterIndex = 6

            If SaveAsDialog.ShowDialog = DialogResult.OK Then
                Dim ext As String = ""
                Select Case SaveAsDialog.FilterIndex
                    Case 1
                        x = ImageFormat.Jpeg
                        ext = ".jpg"
                    Case 2
                        x = ImageFormat.Emf
                        ext = ".emf"
                    Case 3
                        x = ImageFormat.Bmp
                        ext = ".bmp"
                    Case 4
                        x = ImageFormat.Wmf
                        ext = ".wmf"
                    Case 5
                        x = ImageFormat.Gif
                        ext = ".gif"
                    Case 6
                        x = ImageFormat.Png
                        ext = ".png"
                    Case 7
                        x = ImageFormat.Tiff
                        ext = ".tif"
                End Select

                'The dialog appends the extension; the prefix must not carry it
                Dim prefix As String = Path.Combine(Path.GetDirectoryName(SaveAsDialog.FileName), Path.GetFileNameWithoutExtension(SaveAsDialog.FileName))

                ' For example, "C:\out\run.png" gives the prefix "C:\out\run" and files such as
                ' "C:\out\run_particle_3.png".
                For i As Integer = 0 To imgs.Count - 1
                    ' This rewrites the caller's list in place.
                    If InStr(sfn(i), "/") Then sfn(i) = Replace(sfn(i), "/", " over ") 'for invisible chars we get backslashes in file names..

                    If SaveAsDialog.FilterIndex = 1 Then
                        'Save picture as JPEG using extra parameters
                        imgs(i).Save(prefix & "_" & sfn(i) & ext, encode, eps)
                    Else
                        'Save image without extra parameters
                        saveImage(imgs(i), prefix & "_" & sfn(i) & ext, x)
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox("Not all images could be saved. Please check the file names and whether the specified files might be in use.", vbExclamation, "Error")
        End Try
    End Sub

    Private Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo
        For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageEncoders()
            ' Matches on the format GUID. Returns Nothing when no codec matches.
            If codec.FormatID = format.Guid Then Return codec
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' GDI+ has no metafile encoders: Image.Save writes PNG data for Emf and Wmf. A metafile is
    ''' therefore recorded by drawing the image into one, and a Windows metafile is converted from
    ''' that recording with its placeable header.
    ''' </summary>
    Private Sub saveImage(im As Drawing.Image, fileName As String, format As ImageFormat)
        If Not format.Equals(ImageFormat.Emf) AndAlso Not format.Equals(ImageFormat.Wmf) Then
            im.Save(fileName, format)
            Return
        End If
        Using reference = Me.CreateGraphics(), recording As New MemoryStream()
            Dim hdc = reference.GetHdc()
            Using mf As New Metafile(recording, hdc, New Rectangle(0, 0, im.Width, im.Height), MetafileFrameUnit.Pixel, EmfType.EmfOnly)
                reference.ReleaseHdc(hdc)
                Using g = Graphics.FromImage(mf)
                    g.DrawImage(im, 0, 0, im.Width, im.Height)
                End Using
                Using fs As New FileStream(fileName, FileMode.Create)
                    If format.Equals(ImageFormat.Emf) Then
                        saveMetafile(fs, mf)
                    Else
                        Dim hEmf = mf.GetHenhmetafile()
                        Dim size = GdipEmfToWmfBits(hEmf, 0, Nothing, MM_ANISOTROPIC, EmfToWmfBitsFlagsIncludePlaceable)
                        Dim bits(size - 1) As Byte
                        GdipEmfToWmfBits(hEmf, size, bits, MM_ANISOTROPIC, EmfToWmfBitsFlagsIncludePlaceable)
                        fs.Write(bits, 0, size)
                    End If
                End Using
            End Using
        End Using
    End Sub

    Private Shared Sub saveMetafile(ByVal stream As Stream, ByVal metafile As Metafile)
        ' Truncated to Int32 to match the Integer parameter of the GetEnhMetaFileBits declaration.
        Dim hEmf As Integer = metafile.GetHenhmetafile().ToInt32()

        ' Get the size of the buffer required for the call to GetEnhMetaFileBits.
        Dim bufferSize As Integer = GetEnhMetaFileBits(hEmf, 0, Nothing)

        ' Create a new byte array to hold the metafile bits.
        Dim buffer(bufferSize - 1) As Byte

        ' Get the metafile bits by passing the previously created byte array into the
        ' call to GetEnhMetaFileBits.
        If GetEnhMetaFileBits(hEmf, bufferSize, buffer) <= 0 Then
            ' The second call fills the buffer that the first call sized. A result of zero means
            ' it failed.
            Throw New ApplicationException("GetEnhMetaFileBits failed")
        End If

        ' Write the bits to the specified stream.
        stream.Write(buffer, 0, bufferSize)
    End Sub

    Private Sub cmdKeepAspectRatio_Click(sender As Object, e As EventArgs) Handles cmdKeepAspectRatio.Click
        cmdKeepAspectRatio.ImageIndex = (cmdKeepAspectRatio.ImageIndex + 1) Mod 2
    End Sub

    Private Sub PropertyGrid_PropertyValueChanged(s As Object, e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid.PropertyValueChanged
        UpdatePreviewImage()
    End Sub

End Class
