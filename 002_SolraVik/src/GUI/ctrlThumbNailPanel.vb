' Shows one particle as a thumbnail with a caption of its ID and FwsRatio, tinted with its set's
' colour. The constructor chooses between the particle's image and a placeholder icon, sizes the
' drawing board and stores its starting size for later aspect-ratio adjustments. Clicks,
' double-clicks and mouse-downs on the caption, board or layout panel are re-raised as the
' control's own events with the control as sender. Selected restyles the caption for contrast
' against the tint, and the Image setter resizes the control to the new picture's shape, moving to
' the UI thread when needed.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Imaging

Namespace GUI
''' <summary>
''' A control showing the image of a particle with its name
''' </summary>
Public Class ctrlThumbNailPanel
    Public showColor As Boolean

    Private _particleWrapper As ParticleImageWrapper
    ' Events
    Public Event ThumbnailMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event ThumbnailDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ThumbnailClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    Private _originalImageSize As Size
    Private _IIFThumbnails As Boolean
    Private _fullSizeThumbNail As Boolean

    Public Sub New(ByVal particleImageWrapper As ParticleImageWrapper, ByVal IIFThumbnails As Boolean, ByVal fullsizeThumbNails As Boolean)
        ' Set by the designer
        InitializeComponent()
        _IIFThumbnails = IIFThumbnails
        _fullSizeThumbNail = fullsizeThumbNails

        ' Add any initialization after the InitializeComponent() call.
        Me.Name = particleImageWrapper.Particle.ID
        ' With FwsRatio 0.5 the caption reads the ID followed by "(0.5000)".
        lblFileName.Text = String.Format("{0}({1:0.0000})", Me.Name.ToString, particleImageWrapper.FwsRatio)

        _particleWrapper = particleImageWrapper

        ' Alpha 150 keeps the set's colour partly transparent behind the thumbnail.
        myColor = System.Drawing.Color.FromArgb(150, _particleWrapper.mySet.colorOfSet)

        thumbDrawingBoard.FastDrawingMode = True
        thumbDrawingBoard.drawScale = False
        thumbDrawingBoard.drawWidth = False
        ' This starting size is the reference that SetThumbDrawing scales from.
        _originalImageSize = thumbDrawingBoard.Size


        ' The real image is loaded only when IIF thumbnails are on and either a full-size
        ' thumbnail is wanted or the particle is already processed.
        If (_fullSizeThumbNail OrElse particleImageWrapper.IsProcessed) AndAlso _IIFThumbnails = True Then
            thumbDrawingBoard.Image = particleImageWrapper.Image(_fullSizeThumbNail)
        Else
            thumbDrawingBoard.Image = My.Resources.Photos_icon_big
        End If
        thumbDrawingBoard.Center = True
        thumbDrawingBoard.ZoomToFit()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub


    Private Sub Control_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblFileName.Click
        RaiseEvent ThumbnailClick(Me, e)
    End Sub

    Private Sub Control_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblFileName.DoubleClick
        RaiseEvent ThumbnailDoubleClick(Me, e)
    End Sub

    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblFileName.MouseDown
        Dim newMouseEvent As MouseEventArgs
        Dim ctrl As Control = CType(sender, Control)
        ' Adds the caption's offset so listeners get coordinates relative to this control rather
        ' than to the label.
        newMouseEvent = New MouseEventArgs(e.Button, e.Clicks, e.X + ctrl.Left, e.Y + ctrl.Top, e.Delta)
        RaiseEvent ThumbnailMouseDown(Me, newMouseEvent)
    End Sub

    Public Property myColor() As Color
        Get
            Return TableLayoutPanel1.BackColor
        End Get
        Set(ByVal value As Color)
            Me.TableLayoutPanel1.BackColor = value
            Me.Invalidate()
        End Set

    End Property

    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
            ' The drawing board is repainted only when its selection state actually changes.
            If thumbDrawingBoard.selected <> value Then
                thumbDrawingBoard.selected = value
                thumbDrawingBoard.Invalidate()
            End If
            If _selected Then
                lblFileName.BackColor = Color.FromArgb(220, Color.White)
                lblFileName.ForeColor = Color.Black
            Else
                lblFileName.BackColor = Color.FromArgb(80, Color.White)
                ' Unselected captions are mostly transparent, so the text colour has to contrast
                ' with the tint behind it.
                lblFileName.ForeColor = ContrastColor(myColor)
            End If
            Me.Invalidate()
        End Set
    End Property

    Private _selected As Boolean

    Private Function ContrastColor(ByVal c As Color) As Color
        Dim d As Integer = 0
        Dim luminance As Double
        ' This is one minus the weighted brightness: white gives 0 and black gives 1.
        luminance = 1 - ((0.299 * c.R) + (0.587 * c.G) + (0.114 * c.B)) / 255
        ' Light colours, below 0.5, get black text and dark ones white; the three-argument
        ' FromArgb yields opaque grey.
        If luminance < 0.5 Then d = 0 Else d = 255
        Return Color.FromArgb(d, d, d)
    End Function
    Public ReadOnly Property ParticleImageWrapper() As ParticleImageWrapper
        Get
            Return _particleWrapper
        End Get
    End Property

    Public Property Image() As Image
        Get
            Return thumbDrawingBoard.Image
        End Get
        Set(ByVal value As Image)
            Me.SetThumbDrawing(value)
        End Set
    End Property

    Private Sub SetThumbDrawing(ByVal img As Image)
        ' With IIF thumbnails off, the new image is ignored.
        If _IIFThumbnails = True Then
            If Me.InvokeRequired Then
                Dim d As New Action(Sub() Me.SetThumbDrawing(img))
                ' BeginInvoke queues the call on the UI thread and returns at once, so the image
                ' appears later.
                Me.BeginInvoke(d)
            Else
                ' determine aspect ratio
                Dim aspectRatioImage As Double = img.Height * 1.0 / img.Width
                ' Example, starting size 100x100: a 100-wide by 200-high image gives ratio 2 and
                ' width 50; a 100-wide by 50-high image gives ratio 0.5 and height 50 plus the
                ' caption row's height.
                If aspectRatioImage > 1 Then
                    ' higher than wide
                    Me.Width = CInt(Me._originalImageSize.Height / aspectRatioImage)

                Else
                    ' wider
                    Me.Height = CInt(aspectRatioImage * Me._originalImageSize.Width + TableLayoutPanel1.RowStyles(1).Height)
                End If
                Me.thumbDrawingBoard.Image = img
                thumbDrawingBoard.ZoomToFit()
            End If

        End If
    End Sub

    Private Sub thumbDrawingBoard_Click(sender As Object, e As EventArgs) Handles thumbDrawingBoard.Click
        RaiseEvent ThumbnailClick(Me, e)

    End Sub

    Private Sub TableLayoutPanel1_Click(sender As Object, e As EventArgs) Handles TableLayoutPanel1.Click
        RaiseEvent ThumbnailClick(Me, e)
    End Sub

End Class
End Namespace
