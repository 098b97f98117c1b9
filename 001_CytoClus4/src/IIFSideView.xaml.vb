' Hosts a list of image thumbnails for the particles of a work file and exports those images to
' disk. The thumbnail list is filtered so that a row appears only when its item is in the selected
' set and is either Visible or DisplayAllImages is on. Clicking a row pushes the chosen particle
' to the work file, and UpdateParticleSelected moves the list selection back when another view
' picks one. Export commands open a dialog, remember its choices in My.Settings, then either write
' one particle's files directly or hand a list of ThumbnailItems to a BackgroundWorker run inside
' dlgLongJob. Property change events are sent on the thread that built the control.
Imports System.Threading
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Threading
Imports SolraVik
Imports SolraVik.Data.ParticleHandling
Imports Utils.ImagePacking
Imports System.IO
Imports Utils.Wpf

Public Class IIFSideView

    Implements INotifyPropertyChanged

    ''' <summary>
    ''' One logger per type, named after the declaring class, shared by all instances for the export
    ''' error reports.
    ''' </summary>
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Cleared by DeInit; every CanExecute predicate checks it for Nothing, so commands report
    ''' disabled after teardown.
    ''' </summary>
    Private _workfile As WorkFile
    Private _thumbProvider As ThumbnailProvider
    ''' <summary>
    ''' When True the filter ignores each item's Visible flag, so every item in the set is listed
    ''' and exported; the constructor turns it on when the data file has no background image.
    ''' </summary>
    Private _displayAllImages As Boolean = False

    Public Sub New(ByVal wf As WorkFile)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _workfile = wf
        ' No recorded background means the list starts by showing all in-set images regardless of
        ' Visible.
        If _workfile.Datafile.CytoSettings.iif.Background Is Nothing Then _displayAllImages = True

        ' DataContext is set to this control before the commands are built, and the
        ' ThumbnailProvider is created here from the work file.
        initDataContext()
        CreateImportIIFCommand()
        CreateSaveImagesCommand()
        CreateGenerateOverviewImageCmd()
        CreateOpenImageCommand()
    End Sub

    Public Sub update()
        ' The first column's header shows the selected set, then the provider refreshes its
        ' membership for that set.
        CType(thumbnailList.View, System.Windows.Controls.GridView).Columns(0).Header = _workfile.SelectedSet
        _thumbProvider.updateSet()
    End Sub

    ''' <summary>
    ''' Exposed for XAML binding through DataContext = Me and enumerated by InvalidateAllImages.
    ''' </summary>
    Public ReadOnly Property Thumbnails() As ThumbnailProvider
        Get
            Return _thumbProvider
        End Get
    End Property

    Private Sub initDataContext()
        Me.DataContext = Me
        _thumbProvider = New ThumbnailProvider(_workfile)
    End Sub

    ''' <summary>
    ''' Filter handler for the collection view. An item is accepted only when it is InSet and also
    ''' Visible or DisplayAllImages is on; everything else falls through to Accepted = False.
    ''' </summary>
    Private Sub FilterPredicateFunction(ByVal sender As Object, ByVal e As System.Windows.Data.FilterEventArgs)
        Dim item As ThumbnailItem = CType(e.Item, ThumbnailItem)
        If item.Visible OrElse _displayAllImages Then
            If (item.InSet) Then
                e.Accepted = True
                Return
            End If
        End If

        e.Accepted = False
    End Sub

    ''' <summary>
    ''' Each item drops its cached image, then the view is refreshed so the filter runs again and
    ''' rows rebind to fresh images.
    ''' </summary>
    Public Sub InvalidateAllImages()
        For Each item As ThumbnailItem In Thumbnails
            item.InvalidateImage()
        Next
        ' ItemsSource must be a DataVirtualizationCollectionView; any other source makes this cast
        ' throw.
        CType(thumbnailList.ItemsSource, DataVirtualizationCollectionView).Refresh()
    End Sub

#Region "Selection"

    '!!! THIS IS A LITTLE HACKISH: it depends on the thumbnailasked to be added in the correct order: start at the top and go left-to-right, top-to-bottom
    Public Sub UpdateParticleSelected(ByVal partId As Integer, ByVal src As UpdateOrigin)
        ' visibleIndex counts the items before the match that are InSet and shown by the filter
        ' (Visible, or DisplayAllImages is on). It is used as the row index in the list.
        Dim visibleIndex As Integer = 0
        ' Walks the provider in its own order, counting only rows the filter would show, so the
        ' count at the match equals the row index in the list. Example: items A (shown), B (not in
        ' set), C (shown), D (match) give visibleIndex 2.
        For i As Integer = 0 To _thumbProvider.Count - 1
            Dim item As ThumbnailItem = _thumbProvider(i)
            If CType(item.Particle, SolraVik.Data.ParticleHandling.Particle).ID = partId Then
                ' A particle that is outside the set or not shown leaves the list selection
                ' unchanged.
                If Not item.InSet OrElse Not (item.Visible OrElse _displayAllImages) Then
                    Exit For
                End If
                ' Selecting and scrolling only happen for a shown match; if no ID matches, the
                ' loop ends with no change.
                thumbnailList.SelectedIndex = visibleIndex
                thumbnailList.ScrollIntoView(thumbnailList.SelectedItem)
                Return
            End If
            If item.InSet AndAlso (item.Visible OrElse _displayAllImages) Then
                visibleIndex += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs when a list row is selected. The work file is told only when the particle ID differs
    ''' from the current one, so reselecting the same row sends no update.
    ''' </summary>
    Private Sub HandleSelected(sender As Object, e As System.Windows.RoutedEventArgs)
        Dim clicked As ThumbnailItem = CType(CType(sender, System.Windows.Controls.ListViewItem).Content, ThumbnailItem)
        If _workfile.selectedParticle.ID <> clicked.Particle.ID Then
            _workfile.selectedParticle = clicked.Particle
            ' The update is tagged with UpdateOrigin.IifSideViewer as its source.
            _workfile.updateParticleSelected(UpdateOrigin.IifSideViewer)
        End If
    End Sub

    ''' <summary>
    ''' Double-click opens the particle image; holding Ctrl passes True as the second argument to
    ''' ShowIIFImage.
    ''' </summary>
    Private Sub HandleDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim clicked As ThumbnailItem = CType(CType(sender, System.Windows.Controls.ListViewItem).Content, ThumbnailItem)
        clicked.WorkFile.ShowIIFImage(clicked.Particle, (Keyboard.Modifiers And ModifierKeys.Control) = ModifierKeys.Control)
    End Sub

    ''' <summary>
    ''' Gives the clicked control keyboard focus if focus is not already inside it.
    ''' </summary>
    Private Sub _PreviewMouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        Dim ctrl As System.Windows.Controls.Control = CType(sender, System.Windows.Controls.Control)
        If ctrl.IsKeyboardFocusWithin = False Then ctrl.Focus()
    End Sub

#End Region

    ''' <summary>
    ''' Teardown order: bindings are detached first by clearing DataContext, then the work file
    ''' reference is dropped, then the import and save commands are destroyed and the provider is
    ''' released.
    ''' </summary>
    Public Sub DeInit()
        Me.DataContext = Nothing
        _workfile = Nothing
        _importIIFCmd.Destroy()
        _saveImagesCmd.Destroy()
        _thumbProvider.DeInit()
        _thumbProvider = Nothing
    End Sub

    ''' <summary>
    ''' Changing the flag refreshes the view because the filter reads it, re-queries the save
    ''' command's CanExecute, and raises PropertyChanged; setting the same value does nothing.
    ''' </summary>
    Public Property DisplayAllImages As Boolean
        Get
            Return _displayAllImages
        End Get
        Set(value As Boolean)
            If value <> _displayAllImages Then
                _displayAllImages = value
                CType(thumbnailList.ItemsSource, DataVirtualizationCollectionView).Refresh()
                _saveImagesCmd.RaiseCanExecuteChanged(Me, Nothing)
                DispatchPropertyChanged("DisplayAllImages")
            End If
        End Set
    End Property

#Region "Export"

    ''' <summary>
    ''' Order sets the 1-based filter index: 1 JPEG, 2 BMP, 3 GIF, 4 PNG, 5 TIFF, as decoded by
    ''' FilterIndexToType.
    ''' </summary>
    Public Const IMAGE_SAVE_FILTER As String _
        = "JPEG image|*.jpg|" _
        & "Windows bitmap|*.bmp|" _
        & "Graphics interchange format|*.gif|" _
        & "Portable Network Graphic|*.png|" _
        & "Tagged image file format|*.tif"

    ''' <summary>
    ''' Same five names in the same order as IMAGE_SAVE_FILTER, so one stored filter index works
    ''' with both lists; every entry shares one identical pattern.
    ''' </summary>
    Public Const IMAGE_SAVE_DIRECTORY_FILTER As String = "JPEG image|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3|" _
    & "Windows bitmap|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3|" _
    & "Graphics interchange format|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3|" _
    & "Portable Network Graphic|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3|" _
    & "Tagged image file format|*.EDF8A710-14E0-48F0-B40A-58E87E1912C3"

    Private _generateOverviewImageCmd As RelayCommand

    ' GenerateOverviewImageCmd
    Public ReadOnly Property GenerateOverviewImageCmd() As ICommand
        Get
            Return _generateOverviewImageCmd
        End Get
    End Property
    ''' <summary>
    ''' Binds the overview command to its execute and can-execute handlers; all are enabled only
    ''' when a data file is loaded with IIFCheck on.
    ''' </summary>
    Private Sub CreateGenerateOverviewImageCmd()
        _generateOverviewImageCmd = New RelayCommand( _
            New Action(Of Object)(AddressOf ExecuteGenerateOverviewImageCmd), _
            New Predicate(Of Object)(AddressOf CanExecuteGenerateOverviewImageCmd))
    End Sub
    Private Function CanExecuteGenerateOverviewImageCmd(ByVal param As Object) As Boolean
        Return (_workfile IsNot Nothing AndAlso _workfile.Datafile IsNot Nothing AndAlso _workfile.Datafile.MeasurementSettings.IIFCheck)
    End Function
    ''' <summary>
    ''' Builds one packed overview image from several thumbnails. The dialog is prefilled from
    ''' My.Settings, the choices are written back on OK, and the work runs in a BackgroundWorker
    ''' inside dlgLongJob.
    ''' </summary>
    Private Sub ExecuteGenerateOverviewImageCmd(ByVal param As Object)
        If thumbnailList.SelectedItems.Count = 1 Then
            Dim clicked As ThumbnailItem = CType(thumbnailList.SelectedItem, ThumbnailItem)
        End If

        Using dlg As New SolraVik.ImageOverviewExport
            With dlg
                .FileDlgCaption = "Select Overview Filename"
                .FileDlgAddExtension = False
                .FileDlgFilter = IMAGE_SAVE_FILTER
                .FileDlgFilterIndex = My.Settings.imageSaveLastFilterIdx
                .FileDlgType = Win32Types.FileDialogType.DLG_SHOW_FILE_SAVE_DLG_ADVANCED
                .FileDlgOkCaption = "Select"
                .FileDlgFileLabel = "Filename"
                .FileDlgCheckFileExists = False
                ' Falls back to the standard data directory when no save path has been stored yet.
                .FileDlgInitialDirectory = If(String.IsNullOrEmpty(My.Settings.lastImageSavePath), Dirs.stdDataDirPath, My.Settings.lastImageSavePath)

                'construct default filename
                Dim defaultName As String = Path.GetFileNameWithoutExtension(_workfile.FileName)
                ' A set with ListID 0 adds nothing; any other set appends its name. Example: work
                ' file "run1.cyz" with set "Algae" gives "run1_Algae", which LegalizeName then
                ' cleans using a space as its replacement character.
                If _workfile.WorkspaceController.SelectedSet.ListID <> 0 Then
                    defaultName = defaultName & "_" & _workfile.WorkspaceController.SelectedSet.Name
                End If
                .FileDlgFileName = Utils.UFile.LegalizeName(defaultName, " "c)

                .chkShowScaleBar.Checked = My.Settings.imageSaveShowScaleBars
                .chkShowParticleId.Checked = My.Settings.imageSaveShowParticleId
                .chkTargetWidth.Checked = My.Settings.imageSaveLimitWidth
                .nupTargetWidth.Value = My.Settings.imageSaveMaxWidth
                .nupTargetWidth.Enabled = My.Settings.imageSaveLimitWidth

                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' Settings are saved only after OK, so a cancelled dialog leaves previous
                    ' choices unchanged.
                    My.Settings.lastImageSavePath = Path.GetDirectoryName(.FileDlgFileName)
                    My.Settings.imageSaveShowScaleBars = .chkShowScaleBar.Checked
                    My.Settings.imageSaveShowParticleId = .chkShowParticleId.Checked
                    My.Settings.imageSaveLastFilterIdx = .FileDlgFilterIndex
                    My.Settings.imageSaveLimitWidth = .chkTargetWidth.Checked
                    My.Settings.imageSaveMaxWidth = CInt(.nupTargetWidth.Value)

                    ' Throws if the dialog returns an index outside 1..5.
                    Dim format As ImageFormat = FilterIndexToType(.FileDlgFilterIndex)
                    Dim destFolder As String = Path.GetDirectoryName(.FileDlgFileName)
                    Dim baseName As String = Path.GetFileNameWithoutExtension(.FileDlgFileName).Trim
                    ' A blank or spaces-only name becomes "overview".
                    If String.IsNullOrEmpty(baseName) Then baseName = "overview"
                    Dim images As IEnumerable(Of ThumbnailItem) = Nothing
                    ' With no selection every in-set item is exported; otherwise only the selected
                    ' rows, in selection order. The filter rule for Visible is applied later, in
                    ' CollectProcessedImages.
                    If thumbnailList.SelectedItems.Count = 0 Then
                        images = _thumbProvider.Where(Function(ByVal item As ThumbnailItem) As Boolean
                                                          Return (item.InSet)
                                                      End Function)
                    Else
                        Dim list As New List(Of ThumbnailItem)
                        For i As Integer = 0 To thumbnailList.SelectedItems.Count - 1
                            list.Add(CType(thumbnailList.SelectedItems(i), ThumbnailItem))
                        Next
                        images = list
                    End If
                    ' The lambda reads the dialog's checkboxes when the worker runs; that is while
                    ' jobDlg.ShowDialog blocks inside the Using block, so the dialog has not yet
                    ' been disposed.
                    Dim jobDlg As New dlgLongJob("Generating Overview.", _
                                            Sub(ByVal worker As Object, ByVal args As DoWorkEventArgs) _
                                            GenerateOverviewImageWorker(worker, args, images.ToList(), destFolder, baseName, format, .chkShowScaleBar.Checked, .chkShowParticleId.Checked, .chkTargetWidth.Checked, CInt(.nupTargetWidth.Value)), _
                                            WhenFinished.AutoClose, _
                                            Cancel.Allowed, _
                                            LogAction.HideLog)
                    jobDlg.ShowDialog()
                End If
            End With
        End Using
    End Sub

    'Draw the bitmap node
    Private Sub DrawNodes(worker As BackgroundWorker, numSteps As Integer, startProgress As Integer, ByRef numImagesDrawn As Integer, bitmap As Bitmap, ByVal n As BlockInfo)
        If n IsNot Nothing AndAlso n.Used Then
            If n.Image IsNot Nothing Then
                Utils.ImagePacking.DrawImage(bitmap, n.Image, n.X, n.Y)
                numImagesDrawn += 1
                Dim percent As Integer = Math.Min(CInt(((startProgress + numImagesDrawn / 4) * 100D / numSteps)), 99)
                worker.ReportProgress(percent, "Merging image")
            End If
            DrawNodes(worker, numSteps, startProgress, numImagesDrawn, bitmap, n.Right)
            DrawNodes(worker, numSteps, startProgress, numImagesDrawn, bitmap, n.Down)
        End If
    End Sub

    'Generate: first determine its dimensions and then paste the images on top of it.
    Private Function GenerateOverviewImage(worker As BackgroundWorker, numSteps As Integer, currProgress As Integer, imageList As List(Of Image), limitWidth As Boolean, targetWidth As Integer) As Image
        ' Nothing is returned for an empty or missing list; GenerateOverviewImageWorker disposes
        ' only a non-Nothing result.
        If imageList Is Nothing OrElse imageList.Count = 0 Then Return Nothing
        Dim nrOfImages As Integer = imageList.Count

        ' largest dimension first
        Dim root As BlockInfo = GeneratePacking(imageList.OrderByDescending(Function(ByVal im As Image) As Integer
                                                                                Return If(im.Width > im.Height, im.Width, im.Height)
                                                                            End Function).ToList(), limitWidth, targetWidth)

        ' The canvas is 24-bit RGB, so the output has no alpha channel; the caller owns and
        ' disposes the bitmap.
        Dim bitmap As New Bitmap(root.Width, root.Height, PixelFormat.Format24bppRgb)
        Dim numImagesDrawn As Integer = 0
        DrawNodes(worker, numSteps, currProgress, numImagesDrawn, bitmap, root)
        Return bitmap
    End Function

    ''' <summary>
    ''' Produces the processed image for each item that passes the list filter, loading thumbnails
    ''' as needed. Cancellation returns Nothing. A failing particle is logged and shown, then
    ''' skipped, so the result can be shorter than the input.
    ''' </summary>
    Private Function CollectProcessedImages(worker As BackgroundWorker, numSteps As Integer, images As List(Of ThumbnailItem), showScalebar As Boolean, showParticleId As Boolean) As List(Of Image)
        Dim result As New List(Of Image)
        Dim len As Integer = images.Count
        For i As Integer = 0 To len - 1
            If worker.CancellationPending Then
                worker.ReportProgress(100, "Aborted overview generation!")
                Return Nothing
            End If
            Dim thumb As ThumbnailItem = images(i)
            ' Items may not be loaded yet; load must come before Particle, Visible and InSet are
            ' used.
            If Not thumb.IsLoaded Then thumb.load()
            Dim part As ImagedParticle = thumb.Particle
            If Me._displayAllImages OrElse thumb.Visible Then
                If thumb.InSet Then
                    ' enter into the set
                    Dim scalebar As Boolean = part.ImageHandling.Scalebar
                    ' The particle's Scalebar flag is off while ProcessedImage is read, and the
                    ' Finally restores it even if processing throws, so the particle's display
                    ' state is left as it was.
                    part.ImageHandling.Scalebar = False
                    Try
                        Dim img As Image = part.ProcessedImage
                        ' Scale bar and particle ID are stamped on from the export options, using
                        ' the particle's own microns-per-pixel value.
                        img = CytoImage.AddTextInfo(img, showScalebar, part.CytoSettings.iif.ImageScaleMuPerPixel, showParticleId, CType(part, SolraVik.Data.ParticleHandling.Particle).ID)
                        result.Add(img)
                    Catch ex As Exception
                        _log.Error(String.Format("Could not process image from particle '{0}'", part.ID), ex)
                        MessageBox.Show(String.Format("Could not process image from: '{0}'{1}{2}", part.ID, Environment.NewLine, ex.Message), "Export Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    Finally
                        part.ImageHandling.Scalebar = scalebar
                    End Try
                Else
                    'outside the set
                End If
            End If
            ' Progress is reported for every item, skipped or not. Example: i = 7 of 8 images with
            ' numSteps 11 gives 700 / 11 = 63.6, reported as 64.
            Dim percent As Integer = Math.Min(CInt(i * 100 / numSteps), 99)
            worker.ReportProgress(percent, String.Format("Processing particle {0}", part.ID))
        Next
        Return result
    End Function

    'worker to export the selected view of IIF images into one big overview image
    Private Sub GenerateOverviewImageWorker(ByVal sender As System.Object, ByVal args As System.ComponentModel.DoWorkEventArgs, images As List(Of ThumbnailItem), destFolder As String, baseName As String, fileType As ImageFormat, showScalebar As Boolean, showParticleId As Boolean, limitWidth As Boolean, targetWidth As Integer)
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim numImages As Integer = images.Count
        Dim imageExt As String = Utils.UImage.ExtensionForType(fileType)
        Try
            'ok, create the overview image and fill it
            Dim nrSteps As Integer = numImages + CInt(numImages / 4) + 1  'collecting processed images once each; collecting original image 3 times in average), generating overview image once       
            Dim imageList As List(Of Image) = CollectProcessedImages(worker, nrSteps, images, showScalebar, showParticleId)
            ' Cancellation during collection returns before packing, so a Nothing image list never
            ' reaches GenerateOverviewImage.
            If worker.CancellationPending Then Exit Sub
            ' images.Count becomes the starting progress for the drawing phase, so progress goes
            ' on from where collection ended.
            Dim overview As Image = GenerateOverviewImage(worker, nrSteps, images.Count, imageList, limitWidth, targetWidth)
            Try
                ' Exit Sub inside this Try still runs the Finally, so the overview bitmap is
                ' disposed even when cancelled here.
                If worker.CancellationPending Then Exit Sub
                ' Output path is destFolder plus baseName plus the extension for the chosen
                ' format; the file name's own extension was stripped earlier.
                Dim filename As String = Path.Combine(destFolder, baseName & imageExt)
                SaveOverviewImageToDisk(overview, filename, fileType)
            Finally
                If overview IsNot Nothing Then overview.Dispose()
            End Try
            worker.ReportProgress(100, "Done!")
        Catch ex As Exception
            _log.Error("GenerateOverviewImage", ex)
            MessageBox.Show(ex.Message, "Error Generating Overview", MessageBoxButton.OK, MessageBoxImage.Error)
            worker.ReportProgress(100, "Done!")
        End Try
    End Sub

    Private _openImageCmd As RelayCommand

    ' OpenImageCmd
    Public ReadOnly Property OpenImageCmd() As ICommand
        Get
            Return _openImageCmd
        End Get
    End Property

    ''' <summary>
    ''' Open command, enabled under the same IIFCheck rule as export.
    ''' </summary>
    Private Sub CreateOpenImageCommand()
        _openImageCmd = New RelayCommand( _
            New Action(Of Object)(AddressOf ExecuteOpenImageCmd), _
            New Predicate(Of Object)(AddressOf CanExecuteOpenImageCmd))
    End Sub
    Private Function CanExecuteOpenImageCmd(ByVal param As Object) As Boolean
        Return (_workfile IsNot Nothing AndAlso _workfile.Datafile IsNot Nothing AndAlso _workfile.Datafile.MeasurementSettings.IIFCheck)
    End Function
    ''' <summary>
    ''' A parameter of "New" sets makeNew. The first selected particle is opened with makeNew, and
    ''' every further selected one with True; with no selection nothing happens.
    ''' </summary>
    Private Sub ExecuteOpenImageCmd(ByVal param As Object)
        Dim makeNew As Boolean = CStr(param) = "New"
        Dim count As Integer = thumbnailList.SelectedItems.Count
        If count = 0 Then Return 'use command buttons instead of context menus! better visibility

        'first item!
        Dim clicked As ThumbnailItem = CType(thumbnailList.SelectedItems(0), ThumbnailItem)
        clicked.WorkFile.ShowIIFImage(clicked.Particle, makeNew)
        'add rest to this viewer
        For i As Integer = 1 To count - 1
            clicked = CType(thumbnailList.SelectedItems(i), ThumbnailItem)
            clicked.WorkFile.ShowIIFImage(clicked.Particle, True)
        Next
    End Sub

    Private _saveImagesCmd As RelayCommand


    ' SaveCommand
    Public ReadOnly Property SaveImagesCmd() As ICommand
        Get
            Return _saveImagesCmd
        End Get
    End Property
    ''' <summary>
    ''' Save command; its CanExecute is re-queried when DisplayAllImages changes.
    ''' </summary>
    Private Sub CreateSaveImagesCommand()
        _saveImagesCmd = New RelayCommand( _
            New Action(Of Object)(AddressOf ExecuteSaveImagesCmd), _
            New Predicate(Of Object)(AddressOf CanExecuteSaveImagesCmd))
    End Sub
    Private Function CanExecuteSaveImagesCmd(ByVal param As Object) As Boolean
        Return (_workfile IsNot Nothing AndAlso _workfile.Datafile IsNot Nothing AndAlso _workfile.Datafile.MeasurementSettings.IIFCheck)
    End Function

    ''' <summary>
    ''' Maps the dialog's 1-based filter index to a GDI+ image format in the order of
    ''' IMAGE_SAVE_FILTER; any other value throws.
    ''' </summary>
    Public Shared Function FilterIndexToType(filterIdx As Integer) As ImageFormat
        Select Case filterIdx
            Case 1 : Return ImageFormat.Jpeg
            Case 2 : Return ImageFormat.Bmp
            Case 3 : Return ImageFormat.Gif
            Case 4 : Return ImageFormat.Png
            Case 5 : Return ImageFormat.Tiff
            Case Else : Throw New Exception(String.Format("Save file filter index out of range: '{0}' (range = 1..5)", filterIdx))
        End Select
    End Function

    ''' <summary>
    ''' Saves particle images in up to four variants: original, cropped, pulse plot and background.
    ''' One selected row is saved directly on this thread; otherwise SaveImagesWorker runs in
    ''' dlgLongJob.
    ''' </summary>
    Private Sub ExecuteSaveImagesCmd(ByVal param As Object)

        ' True only when exactly one row is selected; that case uses the single-file filter and a
        ' full file name, while any other count uses the directory filter and the name as a
        ' prefix.
        Dim multipleSelected As Boolean = (thumbnailList.SelectedItems.Count = 1)

        Dim particle As ThumbnailItem = Nothing
        If multipleSelected Then particle = CType(thumbnailList.SelectedItem, ThumbnailItem)

        Using dlg As New SolraVik.ImageExport
            With dlg
                .FileDlgCaption = "Select Save Folder"
                .FileDlgAddExtension = False
                .FileDlgFilter = If(multipleSelected, IMAGE_SAVE_FILTER, IMAGE_SAVE_DIRECTORY_FILTER)
                .FileDlgFilterIndex = My.Settings.imageSaveLastFilterIdx
                .FileDlgType = Win32Types.FileDialogType.DLG_SHOW_FILE_SAVE_DLG_ADVANCED
                .FileDlgOkCaption = "Select"
                .FileDlgFileLabel = If(multipleSelected, "Filename", "Filename prefix")
                .FileDlgCheckFileExists = False
                .FileDlgInitialDirectory = If(String.IsNullOrEmpty(My.Settings.lastImageSavePath), Dirs.stdDataDirPath, My.Settings.lastImageSavePath)
                .FileDlgFileName = If(multipleSelected, String.Format("particle_{0}", particle.Particle.ID), "particle")
                .chkSaveOriginal.Checked = My.Settings.imageSaveOriginal
                .chkSaveCropped.Checked = My.Settings.imageSaveCropped
                .chkSavePulsePlot.Checked = My.Settings.imageSavePulsePlot
                .chkShowScaleBar.Checked = My.Settings.imageSaveShowScaleBars
                .chkShowParticleId.Checked = My.Settings.imageSaveShowParticleId
                ' The background option is available only when the data file recorded a background
                ' image; otherwise it is disabled and cleared.
                If _workfile.Datafile.MeasurementSettings.CytoSettings.iif.Background Is Nothing Then
                    .chkSaveBackground.Enabled = False
                    .chkSaveBackground.Checked = False
                Else
                    .chkSaveBackground.Enabled = True
                    .chkSaveBackground.Checked = My.Settings.imageSaveBackground
                End If

                If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' cnt counts the chosen variants, with background counted only when one
                    ' exists. When it is above 1, each file gets a suffix. Example: original plus
                    ' background gives cnt 2, so the original is saved as name_original.
                    Dim cnt As Integer = 0
                    If .chkSaveOriginal.Checked Then cnt += 1
                    If .chkSaveCropped.Checked Then cnt += 1
                    If .chkSavePulsePlot.Checked Then cnt += 1
                    If _workfile.Datafile.MeasurementSettings.CytoSettings.iif.Background IsNot Nothing AndAlso
                        .chkSaveBackground.Checked Then cnt += 1
                    ' Nothing chosen: the message is shown and the method returns before any
                    ' settings are saved.
                    If cnt = 0 Then
                        MessageBox.Show("You must select at least one of original or cropped options!", "No variant selected", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If

                    My.Settings.lastImageSavePath = Path.GetDirectoryName(.FileDlgFileName)
                    My.Settings.imageSaveOriginal = .chkSaveOriginal.Checked
                    My.Settings.imageSaveCropped = .chkSaveCropped.Checked
                    My.Settings.imageSavePulsePlot = .chkSavePulsePlot.Checked
                    If _workfile.Datafile.MeasurementSettings.CytoSettings.iif.Background IsNot Nothing Then
                        My.Settings.imageSaveBackground = .chkSaveBackground.Checked
                    End If
                    My.Settings.imageSaveShowScaleBars = .chkShowScaleBar.Checked
                    My.Settings.imageSaveShowParticleId = .chkShowParticleId.Checked
                    My.Settings.imageSaveLastFilterIdx = .FileDlgFilterIndex
                    Dim format As ImageFormat = FilterIndexToType(.FileDlgFilterIndex)

                    Dim destFolder As String = Path.GetDirectoryName(.FileDlgFileName)
                    Dim baseName As String = Path.GetFileNameWithoutExtension(.FileDlgFileName).Trim
                    ' A blank or spaces-only name becomes "particle".
                    If String.IsNullOrEmpty(baseName) Then baseName = "particle"

                    Dim imageScaleMuPerPixel As Single = _workfile.Datafile.CytoSettings.iif.ImageScaleMuPerPixel

                    If _workfile.Datafile.MeasurementSettings.CytoSettings.iif.Background IsNot Nothing AndAlso
                        .chkSaveBackground.Checked Then
                        ' The background is written once per export as baseName_background plus
                        ' the extension, whatever the number of particles.
                        Dim filename As String = Path.Combine(destFolder, baseName & "_background" & Utils.UImage.ExtensionForType(format))
                        Dim bitmap As Image = _workfile.Datafile.MeasurementSettings.CytoSettings.iif.Background
                        SaveBackgroundToDisk(bitmap, filename, format)
                    End If

                    If multipleSelected Then

                        ' Single-particle path: load on demand, turn the particle's Scalebar off
                        ' for the export, and restore it in Finally.
                        If Not particle.IsLoaded Then particle.load()
                        Dim imgPart As ImagedParticle = particle.Particle

                        Dim showScalebar As Boolean = imgPart.ImageHandling.Scalebar
                        imgPart.ImageHandling.Scalebar = False
                        Dim ext As String = Utils.UImage.ExtensionForType(format)

                        Dim filename As String = Path.Combine(destFolder, baseName & ext)
                        Try

                            If .chkSaveOriginal.Checked Then
                                Dim filename2 As String = If(cnt <= 1, filename, AddSuffix(filename, "_original"))
                                Dim img As Image = imgPart.Image
                                img = CytoImage.AddTextInfo(img, .chkShowScaleBar.Checked, imageScaleMuPerPixel, .chkShowParticleId.Checked, CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID)
                                SaveToDisk(img, filename2, format, CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID, "Raw")
                                ' AddTextInfo returns the image that is saved here, and this
                                ' disposes it after saving.
                                img.Dispose()
                            End If

                            If .chkSaveCropped.Checked Then
                                ' Cropping needs the recorded background; without one the user is
                                ' told and the other variants still go ahead.
                                If Not _workfile.Datafile.CytoSettings.iif.Background Is Nothing Then
                                    Dim filename2 As String = If(cnt <= 1, filename, AddSuffix(filename, "_cropped"))
                                    Dim img As Image = imgPart.ProcessedImage
                                    img = CytoImage.AddTextInfo(img, .chkShowScaleBar.Checked, imageScaleMuPerPixel, .chkShowParticleId.Checked, CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID)
                                    SaveToDisk(img, filename2, format, CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID, "Cropped")
                                    img.Dispose()
                                Else
                                    MessageBox.Show("The image cannot be cropped because there is no recorded background image in the datafile", "Cropping Not Possible", MessageBoxButton.OK, MessageBoxImage.Error)
                                End If
                            End If

                            If .chkSavePulsePlot.Checked Then
                                Dim filename2 As String = If(cnt <= 1, filename, AddSuffix(filename, "_pulse"))
                                ' A fresh ctrlPartViewPort is built for the particle with change
                                ' events suppressed, only to render its pulse graph to an image,
                                ' and it is disposed afterwards.
                                Using ctrl As New ctrlPartViewPort
                                    ctrl.init(_workfile)
                                    ctrl.changeParticle(CType(imgPart, SolraVik.Data.ParticleHandling.Particle), ChangeEvents.Suppress)
                                    SaveToDisk(ctrl.pulseGraph.GraphPane.GetImage(), filename2, format, CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID, "Pulse Shape")
                                End Using
                            End If
                        Catch ex As Exception
                            _log.Error(String.Format("Could not export particle '{0}'", CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID), ex)
                            MessageBox.Show(String.Format("Could not export particle: '{0}'{1}{2}", CType(imgPart, SolraVik.Data.ParticleHandling.Particle).ID, Environment.NewLine, ex.Message), "Export Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Finally
                            imgPart.ImageHandling.Scalebar = showScalebar
                        End Try
                    Else
                        ' Same selection rule as the overview: no selection means every in-set
                        ' item; WaitForOk with ShowLog keeps the log open after the job.
                        Dim images As IEnumerable(Of ThumbnailItem) = Nothing
                        If thumbnailList.SelectedItems.Count = 0 Then
                            images = _thumbProvider.Where(Function(ByVal item As ThumbnailItem) As Boolean
                                                              Return (item.InSet)
                                                          End Function)
                        Else
                            Dim list As New List(Of ThumbnailItem)
                            For i As Integer = 0 To thumbnailList.SelectedItems.Count - 1
                                list.Add(CType(thumbnailList.SelectedItems(i), ThumbnailItem))
                            Next
                            images = list
                        End If
                        Dim jobDlg As New dlgLongJob("Saving Images.", _
                                                Sub(ByVal worker As Object, ByVal args As DoWorkEventArgs) _
                                                SaveImagesWorker(worker, args, images, destFolder, baseName, format, .chkSaveOriginal.Checked, .chkSaveCropped.Checked, .chkSavePulsePlot.Checked, .chkShowScaleBar.Checked), _
                                                WhenFinished.WaitForOk, _
                                                Cancel.Allowed, _
                                                LogAction.ShowLog)
                        jobDlg.ShowDialog()
                    End If
                End If
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a suffix before the extension and keeps the directory. Example: "out\p.png" with
    ''' "_pulse" gives "out\p_pulse.png".
    ''' </summary>
    Private Shared Function AddSuffix(ByVal pathname As String, suffix As String) As String
        Return Path.Combine(Path.GetDirectoryName(pathname), Path.GetFileNameWithoutExtension(pathname) & suffix & Path.GetExtension(pathname))
    End Function

    ''' <summary>
    ''' Worker for multi-particle export. Each in-set item that passes the filter is saved as
    ''' baseName_ID plus the extension, with variant suffixes when more than one of original,
    ''' cropped or pulse is chosen. Background does not count here because the caller already wrote
    ''' it.
    ''' </summary>
    Private Sub SaveImagesWorker(ByVal sender As System.Object, ByVal args As System.ComponentModel.DoWorkEventArgs, images As IEnumerable(Of ThumbnailItem), destFolder As String, baseName As String, fileType As ImageFormat, original As Boolean, cropped As Boolean, pulseplot As Boolean, showScalebar As Boolean)
        Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
        Dim cntSteps As Integer = 0
        If pulseplot Then cntSteps += 1
        If original Then cntSteps += 1
        If cropped Then cntSteps += 1
        ' No variant chosen: finishes at 100 at once and writes nothing.
        If cntSteps = 0 Then
            worker.ReportProgress(100, "Done!")
            Return
        End If
        Dim steps As Integer = CInt(cntSteps * images.Count)
        Dim ext As String = Utils.UImage.ExtensionForType(fileType)

        Dim imageScaleMuPerPixel As Single = _workfile.Datafile.CytoSettings.iif.ImageScaleMuPerPixel

        For i As Integer = 0 To images.Count - 1
            If worker.CancellationPending Then
                worker.ReportProgress(100, "Aborted conversion!")
                Return
            End If
            ' steps = cntSteps * count, so this reduces to i * 100 / count. Example: 3 items with
            ' 2 variants give steps 6; item 1 reports 1 * 2 * 100 / 6 = 33.
            Dim percent As Integer = Math.Min(CInt(i * cntSteps * 100 / steps), 99)
            Dim thumb As ThumbnailItem = images(i)
            ' Out-of-set items are skipped without loading them.
            If Not thumb.InSet Then
                ' no use to save values outside the set.
            Else
                If Not thumb.IsLoaded Then thumb.load()
                If Me._displayAllImages OrElse thumb.Visible Then
                    Dim part As ImagedParticle = thumb.Particle
                    Dim showScalebar_org As Boolean = part.ImageHandling.Scalebar
                    ' The particle's Scalebar flag is set to the export option for the duration
                    ' and restored in Finally.
                    part.ImageHandling.Scalebar = showScalebar
                    ' Example: base "particle", ID 42 and original plus cropped give
                    ' particle_42_original and particle_42_cropped, each followed by ext.
                    Dim filename As String = Path.Combine(destFolder, String.Format("{0}_{1}", baseName, CType(part, SolraVik.Data.ParticleHandling.Particle).ID) & ext)
                    Try
                        If original Then
                            worker.ReportProgress(percent, String.Format("Exporting particle: '{0}' original", CType(part, SolraVik.Data.ParticleHandling.Particle).ID))
                            Dim filename2 As String = If(cntSteps <= 1, filename, AddSuffix(filename, "_original"))
                            Dim imgPart As Image = part.Image
                            ' AddScalebar returns the image that is saved here, and this disposes
                            ' it after saving.
                            If showScalebar Then
                                imgPart = CytoImage.AddScalebar(imgPart, imageScaleMuPerPixel)
                            End If
                            SaveToDisk(imgPart, filename2, fileType, CType(part, SolraVik.Data.ParticleHandling.Particle).ID, "Raw")
                            If showScalebar Then imgPart.Dispose()
                        End If

                        If cropped Then
                            If Not _workfile.Datafile.CytoSettings.iif.Background Is Nothing Then
                                ' Sub-step offset +1 places cropped progress after the original
                                ' within the item's slice; it is capped at 99.
                                worker.ReportProgress(CInt(Math.Min((i * cntSteps + 1) * 100 / steps, 99)), String.Format("Exporting particle: '{0}' cropped", CType(part, SolraVik.Data.ParticleHandling.Particle).ID))
                                Dim filename2 As String = If(cntSteps <= 1, filename, AddSuffix(filename, "_cropped"))
                                SaveToDisk(part.ProcessedImage, filename2, fileType, CType(part, SolraVik.Data.ParticleHandling.Particle).ID, "Cropped")
                            Else
                                ' Without a background the cropped variant is only reported as an
                                ' error in the progress log, and no file is written.
                                worker.ReportProgress(CInt(Math.Min((i * cntSteps + 1) * 100 / steps, 99)), String.Format("Exporting particle: '{0}' cropped - ERROR NO BACKGROUND IMAGE", CType(part, SolraVik.Data.ParticleHandling.Particle).ID))
                            End If

                        End If

                        If pulseplot Then
                            ' The pulse plot uses offset +2 within the item's progress slice.
                            worker.ReportProgress(CInt(Math.Min((i * cntSteps + 2) * 100 / steps, 99)), String.Format("Exporting particle: '{0}' pulse shape", CType(part, SolraVik.Data.ParticleHandling.Particle).ID))
                            Dim filename2 As String = If(cntSteps <= 1, filename, AddSuffix(filename, "_pulse"))
                            Using ctrl As New ctrlPartViewPort
                                ctrl.init(_workfile)
                                ctrl.changeParticle(CType(part, SolraVik.Data.ParticleHandling.Particle), ChangeEvents.Suppress)
                                SaveToDisk(ctrl.pulseGraph.GraphPane.GetImage(), filename2, fileType, CType(part, SolraVik.Data.ParticleHandling.Particle).ID, "Pulse Shape")
                            End Using
                        End If

                    Catch ex As Exception
                        _log.Error(String.Format("Could not export particle '{0}'", CType(part, SolraVik.Data.ParticleHandling.Particle).ID), ex)
                        MessageBox.Show(String.Format("Could not export particle: '{0}'{1}{2}", CType(part, SolraVik.Data.ParticleHandling.Particle).ID, Environment.NewLine, ex.Message), "Export Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    Finally
                        part.ImageHandling.Scalebar = showScalebar_org
                    End Try
                End If
            End If
        Next
        worker.ReportProgress(100, "Done!")
    End Sub

    ''' <summary>
    ''' Linear search of the installed GDI+ encoders for one whose FormatID matches the format's
    ''' Guid; returns Nothing when none matches.
    ''' </summary>
    Public Shared Function GetEncoder(ByVal format As ImageFormat) As ImageCodecInfo
        Dim codecs() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
        Dim codec As ImageCodecInfo
        For Each codec In codecs
            If codec.FormatID = format.Guid Then
                Return codec
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes one particle image with metadata: data file path, particle ID, measurement start as
    ''' an ISO 8601 round-trip string, and the process label. img must be a Bitmap or the cast
    ''' throws.
    ''' </summary>
    Private Sub SaveToDisk(img As Image, filename As String, format As ImageFormat, particleId As Integer, process As String)
        Dim metadata As New List(Of Tuple(Of String, String))
        metadata.Add(Tuple.Create("Datafile", _workfile.FileName))
        metadata.Add(Tuple.Create("Particle ID", particleId.ToString))
        metadata.Add(Tuple.Create("Date", _workfile.Datafile.MeasurementInfo.MeasurementStart.ToString("o")))
        metadata.Add(Tuple.Create("Process", process))
        Dim desc As String = String.Format("{0} - {1}", Path.GetFileName(_workfile.FileName), particleId)
        Utils.UImage.SaveToDisk(CType(img, Bitmap), filename, format, "CytoClus", desc, _workfile.Datafile.MeasurementInfo.MeasurementStart, metadata)
    End Sub

    ''' <summary>
    ''' Same metadata layout as SaveToDisk, with "background" in place of the particle ID and the
    ''' process.
    ''' </summary>
    Private Sub SaveBackgroundToDisk(img As Image, filename As String, format As ImageFormat)
        Dim metadata As New List(Of Tuple(Of String, String))
        metadata.Add(Tuple.Create("Datafile", _workfile.FileName))
        metadata.Add(Tuple.Create("Particle ID", "background"))
        metadata.Add(Tuple.Create("Date", _workfile.Datafile.MeasurementInfo.MeasurementStart.ToString("o")))
        metadata.Add(Tuple.Create("Process", "background"))
        Dim desc As String = String.Format("{0} - {1}", Path.GetFileName(_workfile.FileName), "background")
        Utils.UImage.SaveToDisk(CType(img, Bitmap), filename, format, "CytoClus", desc, _workfile.Datafile.MeasurementInfo.MeasurementStart, metadata)
    End Sub

    ''' <summary>
    ''' Overview metadata has no particle ID entry because the image combines many particles.
    ''' </summary>
    Private Sub SaveOverviewImageToDisk(img As Image, filename As String, format As ImageFormat)
        Dim metadata As New List(Of Tuple(Of String, String))
        metadata.Add(Tuple.Create("Datafile", _workfile.FileName))
        metadata.Add(Tuple.Create("Date", _workfile.Datafile.MeasurementInfo.MeasurementStart.ToString("o")))
        metadata.Add(Tuple.Create("Process", "Overiew Image"))
        Dim desc As String = String.Format("{0} - {1}", Path.GetFileName(_workfile.FileName), "Overview")
        Utils.UImage.SaveToDisk(CType(img, Bitmap), filename, format, "CytoClus", desc, _workfile.Datafile.MeasurementInfo.MeasurementStart, metadata)
    End Sub

#End Region

#Region "Import"

    Private _importIIFCmd As RelayCommand


    ' ImportCommand
    Public ReadOnly Property ImportIIFCmd() As ICommand
        Get
            Return _importIIFCmd
        End Get
    End Property
    Private Sub CreateImportIIFCommand()
        _importIIFCmd = New RelayCommand( _
            New Action(Of Object)(AddressOf ExecuteImportIIFCmd), _
            New Predicate(Of Object)(AddressOf CanExecuteImportIIFCmd))
    End Sub
    ''' <summary>
    ''' Import requires IIFCheck and is disabled when IIFuseSmartGrid is on.
    ''' </summary>
    Private Function CanExecuteImportIIFCmd(ByVal param As Object) As Boolean
        Return _workfile IsNot Nothing AndAlso
            _workfile.Datafile IsNot Nothing AndAlso
            _workfile.Datafile.MeasurementSettings.IIFCheck AndAlso
            Not _workfile.Datafile.MeasurementSettings.IIFuseSmartGrid
    End Function
    ''' <summary>
    ''' The import work is done by the work file; this command only triggers it.
    ''' </summary>
    Private Sub ExecuteImportIIFCmd(ByVal param As Object)
        _workfile.addIIFParameters()
    End Sub

#End Region

#Region "Property Changed"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged directly when called on the dispatcher captured at construction; from
    ''' any other thread it posts the raise asynchronously to that dispatcher, so handlers always
    ''' run on the UI thread.
    ''' </summary>
    Protected Sub DispatchPropertyChanged(ByVal propertyName As String)

        If Dispatcher.CurrentDispatcher Is _dispatcher Then
            SendPropertyChanged(propertyName)
        Else
            _dispatcher.BeginInvoke(Sub() SendPropertyChanged(propertyName), New Object(-1) {})
        End If
    End Sub

    Protected Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Calls compile away unless a symbol named exactly "Debug" is defined, and the body is empty
    ''' either way.
    ''' </summary>
    <System.Diagnostics.Conditional("Debug")> _
    Protected Sub VerifyCalledOnUIThread()
        'do nothing
    End Sub

#End Region

#Region "Members"
    ' Prevent propogated updates from the background thread trying to update
    ' the UI thread
    Private ReadOnly _dispatcher As Dispatcher = Dispatcher.CurrentDispatcher

#End Region

End Class
