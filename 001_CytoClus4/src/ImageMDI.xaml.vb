' Displays one imaged particle in a zoomable, pannable canvas, measures distances on it in
' micrometres and exports it and related images to disk. The constructor and SetNewParticle fill
' the Text and Image properties, and XAML bindings pick these up through PropertyChanged. Mouse
' handlers share the _moving and _measuring flags: a press picks the mode, a move updates the
' "transform" resource or the measure line, and a release ends the mode. updateImage must run
' before ResetTransform, because ResetTransform reads the size of the cached _imageSource.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports SolraVik
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.GUI
Imports ZedGraph
Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports SolraVik.Types
Imports System.ComponentModel
Imports System.Windows.Media.Imaging
Imports SolraVik.Win32Types
Imports Utils
Imports Utils.UImage


''' <summary>
''' The control is its own DataContext, so the bindings resolve against Text and Image here, and
''' PropertyChanged must be raised with exactly those names.
''' </summary>
Public Class ImageMDI
    Inherits UserControl
    Implements INotifyPropertyChanged

    Private _workfile As WorkFile
    Private _imagedParticle As ImagedParticle
    ''' <summary>
    ''' Micrometres per image pixel, taken from the work file's settings; it converts measured pixel
    ''' lengths into μm.
    ''' </summary>
    Private _imageScaleMuPerPixel As Double
    Public Property ShowOriginal As Boolean
    ''' <summary>
    ''' Translate offset saved when a pan starts; each mouse move adds the mouse displacement to it.
    ''' </summary>
    Private _origin As System.Windows.Point
    ''' <summary>
    ''' Canvas position of the mouse when a pan started.
    ''' </summary>
    Private _start As System.Windows.Point

    ''' <summary>
    ''' Current zoom, shared by the wheel handler, ResetTransform and UpdateText; the wheel keeps it
    ''' between 0.05 and 10.
    ''' </summary>
    Private _scaleFactor As Double = 1.0

    ' The optical magnification factor
    Private _opticalMagnification As Double

    ''' <summary>
    ''' _moving (pan) and _measuring are set one at a time by OnCanvasMouseDown and cleared on mouse
    ''' up or by a right click.
    ''' </summary>
    Private _moving As Boolean = False

    ''' <summary>
    ''' Measure endpoints, in image pixel coordinates because they come from GetPosition(_image), so
    ''' zoom and pan do not change their length.
    ''' </summary>
    Private _measureStart As System.Windows.Point
    Private _measureEnd As System.Windows.Point
    ''' <summary>
    ''' Midpoint of the measure line in image coordinates; UpdateLabelPosition maps it onto the
    ''' canvas for the length label.
    ''' </summary>
    Private _textPosition As System.Windows.Point
    Private _measuring As Boolean = False

    ''' <summary>
    ''' Child indexes inside the "transform" TransformGroup: scale comes before translate, so canvas
    ''' = image * scale + translate, which the zoom and pan math relies on.
    ''' </summary>
    Private Const SCALE_IDX = 0
    Private Const TRANSLATE_IDX = 1

    Sub New(w As WorkFile, ip As ImagedParticle)
        InitializeComponent()
        ' _opticalMagnification comes from the particle's settings and _imageScaleMuPerPixel from
        ' the work file's; SetNewParticle changes neither.
        _workfile = w
        _imagedParticle = ip
        _opticalMagnification = _imagedParticle.CytoSettings.iif.opticalMagnification
        _imageScaleMuPerPixel = _workfile.Datafile.CytoSettings.iif.ImageScaleMuPerPixel

        Me.DataContext = Me
        UpdateText()
        updateImage()
    End Sub

    ''' <summary>
    ''' Swaps the displayed particle but keeps the current zoom and pan, since ResetTransform is not
    ''' called here.
    ''' </summary>
    Public Sub SetNewParticle(p As ImagedParticle)
        _imagedParticle = p
        UpdateText()
        updateImage()
    End Sub

    ''' <summary>
    ''' Finds template parts by name and skips any that are absent, so a template without
    ''' OverflowGrid or MainPanelBorder simply keeps its default look.
    ''' </summary>
    Private Sub ToolBar_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim toolBar = TryCast(sender, ToolBar)
        Dim overflowGrid = TryCast(toolBar.Template.FindName("OverflowGrid", toolBar), FrameworkElement)
        If overflowGrid IsNot Nothing Then
            overflowGrid.Visibility = Visibility.Collapsed
        End If
        Dim mainPanelBorder = TryCast(toolBar.Template.FindName("MainPanelBorder", toolBar), FrameworkElement)
        If mainPanelBorder IsNot Nothing Then
            mainPanelBorder.Margin = New Thickness()
        End If
    End Sub

    Private Sub CanvasLoaded(sender As Object, e As RoutedEventArgs)
        ResetTransform()
    End Sub

    ''' <summary>
    ''' Returns to 100% zoom and centres the image on any axis where the canvas is larger; on a
    ''' smaller axis the offset stays 0, so the image is pinned to that edge.
    ''' </summary>
    Public Sub ResetTransform()
        ' Get the current transform
        Dim transform = _imgCanvas.Resources("transform")
        Dim transformGroup = CType(transform, TransformGroup)
        Dim scaleTransform = CType(transformGroup.Children(SCALE_IDX), ScaleTransform)
        Dim translateTransform = CType(transformGroup.Children(TRANSLATE_IDX), TranslateTransform)

        _scaleFactor = 1.0
        scaleTransform.ScaleX = _scaleFactor
        scaleTransform.ScaleY = _scaleFactor

        ' Example: canvas 800x600 and image 400x300 give offsets x = (800-400)/2 = 200 and y =
        ' (600-300)/2 = 150; an image 1000 wide keeps x = 0.
        Dim cw As Double = _imgCanvas.ActualWidth
        Dim ch As Double = _imgCanvas.ActualHeight
        Dim iw As Double = _imageSource.Width
        Dim ih As Double = _imageSource.Height

        Dim x = 0
        Dim y = 0
        If cw > iw Then
            x = CInt((cw - iw) / 2)
        End If
        If ch > ih Then
            y = CInt((ch - ih) / 2)
        End If

        translateTransform.X = x
        translateTransform.Y = y

        UpdateText()
        ' The label follows the transform, so it is moved again after the transform changes.
        UpdateLabelPosition(transformGroup)
        RenderOptions.SetBitmapScalingMode(_image, BitmapScalingMode.HighQuality)
    End Sub

    ''' <summary>
    ''' Zooms by 10% per wheel notch around the image pixel under the mouse, so that pixel stays
    ''' under the cursor.
    ''' </summary>
    Private Sub OnCanvasMouseWheel(ByVal sender As Object, ByVal e As MouseWheelEventArgs)
        ' Get the current transform
        Dim transform = _imgCanvas.Resources("transform")
        Dim transformGroup = CType(transform, TransformGroup)
        Dim scaleTransform = CType(transformGroup.Children(SCALE_IDX), ScaleTransform)
        Dim translateTransform = CType(transformGroup.Children(TRANSLATE_IDX), TranslateTransform)

        ' Calculate a new scale
        Dim s As Double = IIf(e.Delta > 0, 1.1, 0.9)
        ' Clamping lets the handler stop early: at 10, another zoom-in gives 11, which clamps back
        ' to 10, equals the old value, and returns without redrawing.
        Dim newScaleFactor = UMath.Limit(_scaleFactor * s, 0.05, 10)

        ' Have we changed size?
        If (_scaleFactor = newScaleFactor) Then
            Return
        End If

        _scaleFactor = newScaleFactor

        ' The position is clamped to the image so that zooming with the mouse outside the image
        ' anchors on the nearest image edge.
        Dim pos As System.Windows.Point = e.GetPosition(_image)
        Dim px As Double = UMath.Limit(pos.X, 0, _image.ActualWidth)
        Dim py As Double = UMath.Limit(pos.Y, 0, _image.ActualHeight)

        ' Canvas position of the anchor pixel before the zoom. Example: px = 100, scale 1,
        ' translate 50 gives tx = 150; after scale 1.1 the translate becomes 150 - 110 = 40, so
        ' the pixel stays at 150.
        Dim tx As Double = px * scaleTransform.ScaleX + translateTransform.X
        Dim ty As Double = py * scaleTransform.ScaleY + translateTransform.Y

        ' Zoom in or out on mouse position
        scaleTransform.ScaleX = _scaleFactor
        scaleTransform.ScaleY = _scaleFactor

        translateTransform.X = tx - px * scaleTransform.ScaleX
        translateTransform.Y = ty - py * scaleTransform.ScaleY

        UpdateText()
        UpdateLabelPosition(transformGroup)

        ' Above 100% each pixel is drawn as sharp blocks for inspection; at 100% or below,
        ' high-quality filtering smooths the downscaled image.
        If _scaleFactor > 1 Then
            RenderOptions.SetBitmapScalingMode(_image, BitmapScalingMode.NearestNeighbor)
        Else
            RenderOptions.SetBitmapScalingMode(_image, BitmapScalingMode.HighQuality)
        End If
    End Sub

    ''' <summary>
    ''' Maps the label anchor from image to canvas coordinates with the same transform used for the
    ''' image, so the label stays at the middle of the line through any zoom or pan.
    ''' </summary>
    Private Sub UpdateLabelPosition(t As Transform)
        ' Calculate text position
        Dim p As System.Windows.Point = t.Transform(_textPosition)
        _measureText.SetValue(Canvas.TopProperty, p.Y)
        _measureText.SetValue(Canvas.LeftProperty, p.X)
    End Sub

    ''' <summary>
    ''' A single left click starts a pan, or a measurement when Ctrl alone is held (Ctrl+Shift does
    ''' not count). A middle click also measures. A right click cancels any drag and resets the
    ''' view.
    ''' </summary>
    Private Sub OnCanvasMouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If (e.ChangedButton = MouseButton.Left And e.ClickCount = 1) Then
            If (Keyboard.Modifiers = ModifierKeys.Control) Then
                _measuring = True
            Else
                _moving = True
            End If
        ElseIf (e.ChangedButton = MouseButton.Right And e.ClickCount = 1) Then
            If _measuring Then
                _measuring = False
                HideMeasureLine()
                _imgCanvas.ReleaseMouseCapture()
            ElseIf _moving Then
                _imgCanvas.ReleaseMouseCapture()
                Cursor = Cursors.Arrow
            End If
            ' ResetTransform runs on every single right click, even when no drag is active.
            ResetTransform()
            _moving = False
        ElseIf (e.ChangedButton = MouseButton.Middle And e.ClickCount = 1) Then
            _measuring = True
        End If

        If _moving Then
            ' Get the current transform
            Dim transform = _imgCanvas.Resources("transform")
            Dim transformGroup = CType(transform, TransformGroup)
            Dim scaleTransform = CType(transformGroup.Children(SCALE_IDX), ScaleTransform)
            Dim translateTransform = CType(transformGroup.Children(TRANSLATE_IDX), TranslateTransform)

            ' Captures the mouse so the pan keeps getting move and up events after the cursor
            ' leaves the canvas.
            _start = e.GetPosition(_imgCanvas)
            _origin = New System.Windows.Point(translateTransform.X, translateTransform.Y)
            Cursor = Cursors.Hand
            _imgCanvas.CaptureMouse()
            _moving = True
        ElseIf _measuring Then
            ' The line starts with zero length and stays hidden until a move makes it longer than
            ' 0.1 μm.
            _measureStart = e.GetPosition(_image)
            _measureEnd = _measureStart
            _measureLine.StartPoint = _measureStart
            _measureLine.EndPoint = _measureEnd
            HideMeasureLine()
            _imgCanvas.CaptureMouse()
        End If
    End Sub

    ''' <summary>
    ''' During a pan it moves the image with the mouse; during a measurement it stretches the line,
    ''' updates the length text and shows it only above 0.1 μm.
    ''' </summary>
    Private Sub OnCanvasMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If _moving Then
            ' Get the current transform
            Dim transform = _imgCanvas.Resources("transform")
            Dim transformGroup = CType(transform, TransformGroup)
            Dim scaleTransform = CType(transformGroup.Children(SCALE_IDX), ScaleTransform)
            Dim translateTransform = CType(transformGroup.Children(TRANSLATE_IDX), TranslateTransform)

            ' Translate so the start moves to the current position
            Dim v = _start - e.GetPosition(_imgCanvas)
            translateTransform.X = _origin.X - v.X
            translateTransform.Y = _origin.Y - v.Y

            UpdateLabelPosition(transformGroup)
        ElseIf _measuring Then
            _measureEnd = e.GetPosition(_image)
            _measureLine.EndPoint = _measureEnd
            _textPosition.X = (_measureStart.X + _measureEnd.X) / 2.0
            _textPosition.Y = (_measureStart.Y + _measureEnd.Y) / 2.0
            ' Length in pixels times μm per pixel. Example: from (10,10) to (40,50) is 50 px,
            ' which at 0.5 μm/pixel shows "25 μm".
            Dim l As Double = Math.Sqrt((_measureStart.X - _measureEnd.X) ^ 2 + (_measureStart.Y - _measureEnd.Y) ^ 2) * _imageScaleMuPerPixel
            _measureText.Content = $"{l:0.#} μm"
            ' Get the current transform
            Dim transform = _imgCanvas.Resources("transform")
            Dim transformGroup = CType(transform, TransformGroup)
            If l <= 0.1 Then
                ' A small measurement is not interesting
                HideMeasureLine()
            Else
                ShowMeasureLine()
            End If
            UpdateLabelPosition(transformGroup)
        End If
    End Sub

    ''' <summary>
    ''' Ends the active drag. A measurement longer than 0.1 μm stays on screen until the next
    ''' measurement, a right click or an Original toggle hides it.
    ''' </summary>
    Private Sub OnCanvasMouseUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If _moving Then
            _moving = False
            _imgCanvas.ReleaseMouseCapture()
            Cursor = Cursors.Arrow
        ElseIf _measuring Then
            _measuring = False
            Dim l As Double = Math.Sqrt((_measureStart.X - _measureEnd.X) ^ 2 + (_measureStart.Y - _measureEnd.Y) ^ 2) * _imageScaleMuPerPixel
            If (l <= 0.1) Then
                ' A small measurement is not interesting
                HideMeasureLine()
            End If
            _imgCanvas.ReleaseMouseCapture()
        End If
    End Sub

    Private Sub HideMeasureLine()
        _measurePath.Visibility = Visibility.Hidden
        _measureText.Visibility = Visibility.Hidden
    End Sub

    Private Sub ShowMeasureLine()
        _measurePath.Visibility = Visibility.Visible
        _measureText.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' The order of these five entries fixes the 1-based filter indexes that FilterIndexToType
    ''' decodes.
    ''' </summary>
    Public Const IMAGE_SAVE_FILTER As String = "JPEG image|*.jpg" &
        "|Windows bitmap|*.bmp" &
        "|Graphics interchange format|*.gif" &
        "|Portable Network Graphic|*.png" &
        "|Tagged image file format|*.tif"

    ''' <summary>
    ''' Maps a 1-based filter index (the order of IMAGE_SAVE_FILTER) to a GDI+ format; any index
    ''' outside 1..5, including 0, throws.
    ''' </summary>
    Public Shared Function FilterIndexToType(filterIdx As Integer) As ImageFormat
        Select Case filterIdx
            Case 1
                Return System.Drawing.Imaging.ImageFormat.Jpeg
            Case 2
                Return System.Drawing.Imaging.ImageFormat.Bmp
            Case 3
                Return System.Drawing.Imaging.ImageFormat.Gif
            Case 4
                Return System.Drawing.Imaging.ImageFormat.Png
            Case 5
                Return System.Drawing.Imaging.ImageFormat.Tiff
            Case Else
                Throw New Exception($"Save file filter index out of range: '{filterIdx}' (range = 1..5)")
        End Select
    End Function

    ''' <summary>
    ''' Has the same five format names in the same order as IMAGE_SAVE_FILTER, so either one's
    ''' filter index goes through FilterIndexToType to the same format; every entry has the same
    ''' extension pattern.
    ''' </summary>
    Public Const IMAGE_SAVE_DIRECTORY_FILTER As String = "JPEG image|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3" &
        "|Windows bitmap|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3" &
        "|Graphics interchange format|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3" &
        "|Portable Network Graphic|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3" &
        "|Tagged image file format|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3"

    ''' <summary>
    ''' Searches the installed GDI+ encoders in order for one whose FormatID equals the format's
    ''' Guid, and returns Nothing when none matches.
    ''' </summary>
    Public Shared Function GetEncoder(format As ImageFormat) As ImageCodecInfo
        Dim codecs As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()

        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next codec
        Return Nothing
    End Function

    'http://stackoverflow.com/questions/15808772/add-a-string-to-an-image-using-c-sharp
    '    http://stackoverflow.com/questions/993010/how-to-save-wpf-image-to-disk
    Private Sub SaveToDisk(img As System.Drawing.Image, filename As String, format As ImageFormat, process As String)
        ' Metadata key/value pairs passed along to UImage.SaveToDisk; the date uses the round-trip
        ' "o" format so it keeps full precision and offset.
        Dim doc As New List(Of Tuple(Of String, String))
        doc.Add(Tuple.Create(Of String, String)("Datafile", _workfile.FileName))
        doc.Add(Tuple.Create(Of String, String)("Particle ID", _imagedParticle.ID.ToString))
        doc.Add(Tuple.Create(Of String, String)("Date", _workfile.Datafile.MeasurementInfo.MeasurementStart.ToString("o")))
        doc.Add(Tuple.Create(Of String, String)("Process", process))

        ' The title is the data file name without its directory, then the particle ID.
        Dim title As String = $"{Path.GetFileName(_workfile.FileName)} - {_imagedParticle.ID}"

        ' Save into filename
        UImage.SaveToDisk(CType(img, System.Drawing.Bitmap), filename, format, "CytoClus", title, _workfile.Datafile.MeasurementInfo.MeasurementStart, doc)
    End Sub


    ''' <summary>
    ''' Like SaveToDisk, but the particle ID and the process entry are both recorded as
    ''' "background".
    ''' </summary>
    Private Sub SaveBackgroundToDisk(img As System.Drawing.Image, filename As String, format As ImageFormat)
        Dim doc As New List(Of Tuple(Of String, String))
        doc.Add(Tuple.Create(Of String, String)("Datafile", _workfile.FileName))
        doc.Add(Tuple.Create(Of String, String)("Particle ID", "background"))
        doc.Add(Tuple.Create(Of String, String)("Date", _workfile.Datafile.MeasurementInfo.MeasurementStart.ToString("o")))
        doc.Add(Tuple.Create(Of String, String)("Process", "background"))

        Dim title As String = $"{Path.GetFileName(_workfile.FileName)} - {"background"}"

        ' Save into filename
        UImage.SaveToDisk(CType(img, System.Drawing.Bitmap), filename, format, "CytoClus", title, _workfile.Datafile.MeasurementInfo.MeasurementStart, doc)
    End Sub

    ''' <summary>
    ''' Inserts a suffix before the extension. Example: a directory path ending in particle_5.png
    ''' with "_original" becomes particle_5_original.png in the same directory.
    ''' </summary>
    Private Shared Function AddSuffix(pathname As String, suffix As String) As String
        Return Path.Combine(Path.GetDirectoryName(pathname), Path.GetFileNameWithoutExtension(pathname) + suffix + Path.GetExtension(pathname))
    End Function

    ''' <summary>
    ''' Opens the export dialog preset from saved settings, writes each chosen variant and stores
    ''' the choices back into the settings for next time.
    ''' </summary>
    Private Sub onBtnSaveClick(sender As Object, e As RoutedEventArgs)
        Using dlg As New ImageExport
            dlg.FileDlgCaption = "Save Image"
            dlg.FileDlgAddExtension = True
            dlg.FileDlgFilterIndex = My.Settings.imageSaveLastFilterIdx
            dlg.FileDlgFilter = IMAGE_SAVE_FILTER
            dlg.FileDlgType = FileDialogType.Save
            dlg.FileDlgCheckFileExists = False
            dlg.FileDlgInitialDirectory = If(String.IsNullOrEmpty(My.Settings.lastImageSavePath), Dirs.stdDataDirPath, My.Settings.lastImageSavePath)
            dlg.FileDlgFileName = $"particle_{_imagedParticle.ID}"

            dlg.chkSaveOriginal.Checked = My.Settings.imageSaveOriginal
            dlg.chkSaveCropped.Checked = My.Settings.imageSaveCropped
            dlg.chkSavePulsePlot.Checked = My.Settings.imageSavePulsePlot
            dlg.chkShowScaleBar.Checked = My.Settings.imageSaveShowScaleBars
            dlg.chkShowParticleId.Checked = My.Settings.imageSaveShowParticleId
            ' Without a background image the background option is forced off and disabled,
            ' whatever was saved before.
            If _imagedParticle.CytoSettings.iif.Background Is Nothing Then
                dlg.chkSaveBackground.Enabled = False
                dlg.chkSaveBackground.Checked = False
            Else
                dlg.chkSaveBackground.Enabled = True
                dlg.chkSaveBackground.Checked = My.Settings.imageSaveBackground
            End If
            If dlg.ShowDialog() = Forms.DialogResult.OK Then
                ' chks counts the variants that will be written. With exactly one, the chosen file
                ' name is used as is; with more, each file gets its own suffix, so they do not
                ' overwrite each other.
                Dim chks = 0
                If dlg.chkSaveOriginal.Checked Then
                    chks = chks + 1
                End If
                If dlg.chkSaveCropped.Checked Then
                    chks = chks + 1
                End If
                If dlg.chkSavePulsePlot.Checked Then
                    chks = chks + 1
                End If
                If _imagedParticle.CytoSettings.iif.Background IsNot Nothing AndAlso dlg.chkSaveBackground.Checked Then
                    chks = chks + 1
                End If
                If chks = 0 Then
                    MessageBox.Show("You must select at least one of original or cropped options!", "No variant selected", MessageBoxButton.OK, MessageBoxImage.Stop)
                    Exit Sub
                End If
                My.Settings.lastImageSavePath = Path.GetDirectoryName(dlg.FileDlgFileName)
                My.Settings.imageSaveOriginal = dlg.chkSaveOriginal.Checked
                My.Settings.imageSaveCropped = dlg.chkSaveCropped.Checked
                My.Settings.imageSavePulsePlot = dlg.chkSavePulsePlot.Checked
                My.Settings.imageSaveBackground = dlg.chkSaveBackground.Checked
                My.Settings.imageSaveShowScaleBars = dlg.chkShowScaleBar.Checked
                My.Settings.imageSaveShowParticleId = dlg.chkShowParticleId.Checked
                My.Settings.imageSaveLastFilterIdx = dlg.FileDlgFilterIndex()

                If _imagedParticle.CytoSettings.iif.Background IsNot Nothing Then
                    My.Settings.imageSaveBackground = dlg.chkSaveBackground.Checked
                End If
                Dim format As ImageFormat = FilterIndexToType(dlg.FileDlgFilterIndex)
                Dim filename As String = dlg.FileDlgFileName

                ' The on-screen scale bar setting is turned off during export, since AddTextInfo
                ' adds a bar only when the dialog asks for one. Finally puts the setting back even
                ' if a save throws.
                Dim _scaleBarEnabled As Boolean = _imagedParticle.ImageHandling.Scalebar
                _imagedParticle.ImageHandling.Scalebar = False
                Dim scaleBar = _workfile.Datafile.CytoSettings.iif.ImageScaleMuPerPixel

                Try
                    ' Save
                    If (dlg.chkSaveOriginal.Checked) Then
                        Dim pathName = If(chks <= 1, filename, AddSuffix(filename, "_original"))
                        Dim img = _imagedParticle.Image
                        img = CytoImage.AddTextInfo(img, dlg.chkShowScaleBar.Checked, scaleBar, dlg.chkShowParticleId.Checked, _imagedParticle.ID)
                        SaveToDisk(img, pathName, format, "Raw")
                    End If
                    If (dlg.chkSaveCropped.Checked) Then
                        ' Cropping needs a background image in the work file. Without one, only
                        ' this variant is skipped with a message, and the other chosen variants
                        ' are still saved.
                        If (_workfile.Datafile.CytoSettings.iif.Background IsNot Nothing) Then
                            Dim pathName = If(chks <= 1, filename, AddSuffix(filename, "_cropped"))
                            Dim img = _imagedParticle.ProcessedImage
                            img = CytoImage.AddTextInfo(img, dlg.chkShowScaleBar.Checked, scaleBar, dlg.chkShowParticleId.Checked, _imagedParticle.ID)
                            SaveToDisk(img, pathName, format, "Cropped")
                        Else
                            MessageBox.Show("The image cannot be cropped because there is no recorded background image in the datafile", "Cropping Not Possible", MessageBoxButton.OK, MessageBoxImage.Stop)
                        End If
                    End If
                    If (dlg.chkSavePulsePlot.Checked) Then
                        Dim pathName = If(chks <= 1, filename, AddSuffix(filename, "_pulse"))
                        ' A short-lived viewport is loaded with this work file and particle, with
                        ' change events suppressed, only to render the pulse graph pane into a
                        ' bitmap for saving.
                        Using ctrl As New ctrlPartViewPort
                            ctrl.init(_workfile)
                            ctrl.changeParticle(Me._imagedParticle, ChangeEvents.Suppress)
                            SaveToDisk(ctrl.pulseGraph.GraphPane.GetImage(), pathName, format, "Pulse Shape")
                        End Using
                    End If
                    If (_imagedParticle.CytoSettings.iif.Background IsNot Nothing AndAlso dlg.chkSaveBackground.Checked) Then
                        Dim pathName = If(chks <= 1, filename, AddSuffix(filename, "_background"))
                        Dim img = _imagedParticle.CytoSettings.iif.Background
                        SaveBackgroundToDisk(img, pathName, format)
                    End If
                Finally
                    _imagedParticle.ImageHandling.Scalebar = _scaleBarEnabled
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Stores the toggle state on the particle's image handling and redraws, so the choice moves
    ''' with the particle.
    ''' </summary>
    Private Sub onBtnScalebarClick(sender As Object, e As RoutedEventArgs)
        _imagedParticle.ImageHandling.Scalebar = DirectCast(sender, Primitives.ToggleButton).IsChecked.Value
        updateImage()
    End Sub

    ''' <summary>
    ''' Without a background the cropped view cannot be made, so updateImage falls back to the
    ''' original image after the warning.
    ''' </summary>
    Private Sub onBtnOriginalClick(sender As Object, e As RoutedEventArgs)
        ShowOriginal = DirectCast(sender, Primitives.ToggleButton).IsChecked.Value
        If Not ShowOriginal AndAlso _workfile.Datafile.CytoSettings.iif.Background Is Nothing Then
            MessageBox.Show("Cropping the image is not possible because there is no recorded background image in the datafile.", "Cropping Not Possible", MessageBoxButton.OK, MessageBoxImage.Stop)
        End If
        updateImage()
        ' The image may change size between views, so the old measurement is hidden and the view
        ' re-centred.
        HideMeasureLine()
        ResetTransform()
    End Sub

    Private _text As String
    Private Sub UpdateText()
        ' Displayed magnification is zoom times optical magnification. Example: optical 20 at zoom
        ' 1.1 shows "magnification=22 (110%)".
        _text = $"Particle # {_imagedParticle.ID}, magnification={_scaleFactor * _opticalMagnification:#0.#} ({CInt(_scaleFactor * 100)}%)"
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Text"))
    End Sub

    Public ReadOnly Property Text As String
        Get
            Return _text
        End Get
    End Property

    Private _imageSource As ImageSource

    ''' <summary>
    ''' Rebuilds the cached ImageSource and raises "Image". The original is used when ShowOriginal
    ''' is set or there is no background; otherwise the particle's processed WPF image is used.
    ''' </summary>
    Public Sub updateImage()
        btnScalebar.IsChecked = _imagedParticle.ImageHandling.Scalebar
        If (ShowOriginal OrElse _workfile.Datafile.CytoSettings.iif.Background Is Nothing) Then
            ' The GDI+ image, with a scale bar when enabled, is encoded as BMP into memory and
            ' decoded into a WPF BitmapImage.
            Using ms As New MemoryStream
                Dim raw As System.Drawing.Image = _imagedParticle.Image
                Dim img As System.Drawing.Image = raw
                If _imagedParticle.ImageHandling.Scalebar Then
                    img = CytoImage.AddScalebar(img, _workfile.Datafile.CytoSettings.iif.ImageScaleMuPerPixel)
                End If
                img.Save(ms, ImageFormat.Bmp)
                ' Only the copy with the scale bar is disposed here; the image taken from
                ' _imagedParticle.Image is left as it is.
                If img IsNot raw Then img.Dispose()
                ms.Position = 0
                Dim bitmap As New BitmapImage
                bitmap.BeginInit()
                bitmap.StreamSource = ms
                ' OnLoad reads the whole stream during EndInit, so the bitmap stays valid after
                ' the Using block disposes the MemoryStream. Freeze then makes it read-only and
                ' usable from other threads.
                bitmap.CacheOption = BitmapCacheOption.OnLoad
                bitmap.EndInit()
                bitmap.Freeze()
                _imageSource = bitmap
            End Using
        Else
            _imageSource = _imagedParticle.ProcessedImageWpf
        End If
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Image"))
    End Sub

    ''' <summary>
    ''' Bound from XAML; ResetTransform reads its Width and Height to centre the image.
    ''' </summary>
    Public ReadOnly Property Image As ImageSource
        Get
            Return _imageSource
        End Get
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
