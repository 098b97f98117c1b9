' Shows a bitmap in a zoomable, pannable control and lets the mouse select, measure or pan over
' it. The visible part of the image is a window in image pixels: its top-left is m_Origin, and its
' size is the control size divided by m_ZoomFactor. OnPaint clears the control and calls
' DrawImage, which scales that window onto the client area and then draws overlays (blue tint,
' selection box, measuring tape, scale bar, width tape). MouseDown starts a drag, MouseMove
' updates the rubber band, the tape end or the pan offset, and MouseUp turns a selection into a
' zoom. Set Origin before ZoomFactor, because the ZoomFactor setter clamps the origin against the
' new zoom.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling.CytoImage
Imports SolraVik.GUI

Namespace GUI
Public Class DrawingBoard
    ''' <summary>
    ''' pt1 is fixed at mouse-down and pt2 follows the pointer, both in client pixels; the selection
    ''' box and the measuring tape both use this pair, and dragging stays True from MouseDown until
    ''' MouseUp.
    ''' </summary>
    Dim pt1 As Point
    Dim pt2 As Point
    Dim dragging As Boolean = False

    ''' <summary>
    ''' The pointer mode sets what a drag does; holding Ctrl forces rubber-band selection whatever
    ''' the mode.
    ''' </summary>
    Private _myPointerMode As pointerMode
    Public Property myPointerMode As pointerMode
        Get
            Return _myPointerMode
        End Get
        Set(value As pointerMode)
            _myPointerMode = value
        End Set
    End Property

    ''' <summary>
    ''' Supplies the micrometres-per-pixel scale that the scale bar and DrawMeasuringTape read, so
    ''' it must be set before either is drawn.
    ''' </summary>
    Private _Cytosettings As SolraVik.CytoSettings.SolraVikSetting
    Public Property Cytosettings As SolraVik.CytoSettings.SolraVikSetting
        Get
            Return _Cytosettings
        End Get
        Set(value As SolraVik.CytoSettings.SolraVikSetting)
            _Cytosettings = value
        End Set
    End Property
    Public Enum pointerMode
        selectionMode = 0
        measureMode = 1
        panMode = 2
        passive = 3
    End Enum
    ''' <summary>
    ''' Records the last explicit zoom command, so that an Alt+click in MouseUp can repeat it.
    ''' </summary>
    Private Enum zoomMode
        OriginalSize = 0
        ZoomToFit = 1
    End Enum
    Public Sub New()
        MyBase.New
        ' add any initialization after the InitializeComponent() call
        InitializeComponent

        m_Select_Pen.DashStyle = Drawing2D.DashStyle.Dash

        ' Background erasing is skipped and painting goes to an off-screen buffer, so the Clear
        ' plus DrawImage in OnPaint does not flicker.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' When True, the image is offset horizontally so it sits centred across the width; vertical
    ''' placement stays at the top.
    ''' </summary>
    Public Property Center() As Boolean
        Get
            return _Center
        End Get
        Set(ByVal Value As Boolean)
           _Center = Value
        End Set
    End Property


    ''' <summary>
    ''' The control owns the bitmap: the previous one is disposed whenever a new image or Nothing is
    ''' assigned. Zoom and origin are left as they are, and ApparentImageSize only updates the next
    ''' time ZoomFactor is set, so callers usually follow this with ZoomToFit or ZoomToOriginal.
    ''' </summary>
    Public Property Image As Image
        Get
            Return m_OriginalImage
        End Get
        Set
            If Not m_OriginalImage Is Nothing Then
                m_OriginalImage.Dispose()
                GC.Collect
            End If
            If Value is Nothing Then
                m_OriginalImage = Nothing
                Invalidate
                Return
            End If

            Dim value_copy As New Rectangle(0, 0, Value.Width, Value.Height)
            m_OriginalImage = Value
            Invalidate
        End Set
    End Property

    Public Sub ZoomIn()
        ZoomImage(TRUE)
    End Sub
    Public Sub ZoomOut()
        ZoomImage(FALSE)
    End Sub

    ''' <summary>
    ''' Keeps the centre of the current view fixed while zooming. Example: origin (100,50) and a
    ''' last SrcRect of 400x300 give centre (300,200); zooming to 1.1 in a 400x300 client puts the
    ''' origin at 300-181.8 and 200-136.4, which rounds to (118,64). CheckBounds then clamps that
    ''' origin.
    ''' </summary>
    Private Sub ZoomImage(ByVal ZoomIn As Boolean)
        m_Centerpoint.X = m_Origin.X + SrcRect.Width / 2
        m_Centerpoint.Y = m_Origin.Y + SrcRect.Height / 2

        If (ZoomIn = TRUE) Then
            ZoomFactor = System.Math.Round(ZoomFactor * 1.1, 2)
        Else
            ZoomFactor = System.Math.Round(ZoomFactor * 0.9, 2)
        End If

        m_Origin.X = m_centerpoint.X - (Me.ClientSize.Width / m_ZoomFactor) / 2
        m_Origin.y = m_Centerpoint.y - (Me.ClientSize.Height / m_ZoomFactor) / 2

        CheckBounds
    End Sub

    ''' <summary>
    ''' Inverts the stored bitmap in place, permanently: the matrix maps each colour channel c to
    ''' 1-c and leaves alpha alone, so (200,50,0) becomes (55,205,255). The early Return still runs
    ''' Finally, so the cursor is always restored.
    ''' </summary>
    Public Sub InvertColors()
        Try
            Me.Cursor = Cursors.WaitCursor
            If m_OriginalImage Is Nothing Then Return
            Dim cm As ColorMatrix = New ColorMatrix(New Single()() {New Single() {-1, 0, 0, 0, 0}, New Single() {0, -1, 0, 0, 0}, New Single() {0, 0, -1, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {1, 1, 1, 0, 1}})
            Dim ia As ImageAttributes = New ImageAttributes
            ia.SetColorMatrix(cm)
            Dim g As Graphics = Graphics.FromImage(m_OriginalImage)
            ' SourceCopy overwrites each pixel instead of blending it, which lets the bitmap be
            ' drawn onto itself.
            g.CompositingMode = CompositingMode.SourceCopy
            Dim rc As Rectangle = New Rectangle(0, 0, m_OriginalImage.Width, m_OriginalImage.Height)
            g.DrawImage(m_OriginalImage, rc, 0, 0, m_OriginalImage.Width, m_OriginalImage.Height, GraphicsUnit.Pixel, ia)
            g.Dispose()
            ia.Dispose()
            Invalidate
        Catch ex As Exception
            Throw
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private m_ZoomOnMouseWheel As Boolean = True
    Private m_ZoomFactor As Double = 1
    ''' <summary>
    ''' The on-screen size of the whole image at the current zoom; the ZoomFactor setter refreshes
    ''' it.
    ''' </summary>
    Private m_ApparentImageSize As New Size(0, 0)
    ''' <summary>
    ''' The size, in image pixels, of the window that is currently visible; ComputeDrawingArea sets
    ''' it.
    ''' </summary>
    Private m_DrawWidth As Integer
    Private m_DrawHeight As Integer
    Private m_centerpoint As Point
    Private m_Select_Rect As Rectangle
    Private m_Select_Pen As New Pen(Color.White, 1.5)
    Private m_Measure_Pen As New Pen(Color.White, 1)
    Public drawScale As Boolean = False
    Public drawWidth as Boolean = False
    Dim f As Font = New Font("Arial", 10, FontStyle.Italic)
    Dim stringsize As SizeF
    Dim mu As Char = "μ"c
    Private _Center As Boolean
    Public Property ZoomOnMouseWheel() As Boolean
        Get
            return m_ZoomOnMouseWheel
        End Get
        Set(ByVal Value As Boolean)
            m_ZoomOnMouseWheel = Value
        End Set
    End Property
    Public Property ZoomFactor() As Double
        Get
            return m_ZoomFactor
        End Get
        Set(ByVal Value As Double)
            m_ZoomFactor = Value
            ' Limit the zoom to something reasonable.
            If m_ZoomFactor > 15 Then
                m_ZoomFactor = 15
            End If
            If m_ZoomFactor < 0.05 Then
                m_ZoomFactor = 0.05
            End If
            If Not m_OriginalImage Is Nothing Then
                m_ApparentImageSize.Height = m_OriginalImage.Height * m_ZoomFactor
                m_ApparentImageSize.Width = m_OriginalImage.Width * m_ZoomFactor
                ComputeDrawingArea
                CheckBounds
            End If
            Invalidate
        End Set
    End Property
    Public Property Origin() As Point
        Get
            return m_Origin
        End Get
        Set(ByVal Value As Point)
            m_Origin = Value
            Invalidate
        End Set
    End Property

    Private m_Origin As New Point(0,0)
    Private m_StartPoint As Point
    Private m_OriginalImage As Bitmap
    Private g As Graphics
    Private SrcRect As Rectangle
    Private DestRect As rectangle
    Private _myZoomMode As zoomMode

    Public ReadOnly Property ApparentImageSize() As Size
        Get
            return m_ApparentImageSize
        End Get
    End Property

    Public Sub ZoomToFit()
        Origin = New Point(0, 0)
        If Not m_OriginalImage Is Nothing Then
            ' Uses the smaller of the two scale ratios so the whole image fits. Example: an
            ' 800x600 client and a 1600x800 image give min(0.5, 0.75) = 0.5.
            ZoomFactor = Math.Min(CDbl(ClientSize.Width) / CDbl(m_OriginalImage.Width), CDbl(ClientSize.Height) / CDbl(m_OriginalImage.Height))
            _myZoomMode = zoomMode.ZoomToFit
        End If
    End Sub
    Public Sub ZoomToOriginal()
        Origin = New Point(0, 0)
        If Not m_OriginalImage Is Nothing Then
            ZoomFactor = 1
            _myZoomMode = zoomMode.OriginalSize
        End If
    End Sub
    Private _fastdrawing As Boolean
    Public Property FastDrawingMode As Boolean
        Get
            Return _fastdrawing
        End Get
        Set(value As Boolean)
            _fastdrawing = value
        End Set
    End Property
    Public Sub DrawImage(ByRef g As Graphics)
        If (Not m_OriginalImage Is Nothing) Then
            If FastDrawingMode = True Then
                g.SmoothingMode = SmoothingMode.HighSpeed
                g.CompositingQuality = CompositingQuality.HighSpeed
                g.InterpolationMode = InterpolationMode.Low
            Else
                g.PixelOffsetMode = PixelOffsetMode.HighQuality
                g.SmoothingMode = SmoothingMode.None
                ' Magnified views use nearest neighbour so pixels show as sharp blocks; views at
                ' or below 1:1 use bilinear smoothing.
                g.InterpolationMode = CType(IIf((m_ZoomFactor <= 1), InterpolationMode.HighQualityBilinear, InterpolationMode.NearestNeighbor), InterpolationMode)
                ' When zooming an image, NO interpolation is done.
            End If
            ' This window is stored in a field because ZoomImage reads its size to find the view
            ' centre.
            SrcRect = New Rectangle(m_Origin.X, m_Origin.Y, m_DrawWidth, m_DrawHeight)

            Dim point As Point
            If Center = True Then
                ' When the width ratio is smaller, the image already fills the width and needs no
                ' offset. Example: client 400x300, image 200x200 and zoom 1.5 give ratios 2 and
                ' 1.5, so x = (400-300)/2 = 50.
                If CDbl(ClientSize.Width) / CDbl(m_OriginalImage.Width) < CDbl(ClientSize.Height) / CDbl(m_OriginalImage.Height) Then
                    point = New Point(0, 0)
                Else
                    point = New Point(CInt((ClientSize.Width - (ZoomFactor * m_OriginalImage.Width)) / 2), 0)
                End If
            Else
                point = New Point(0, 0)
            End If

            DestRect = New Rectangle(point.X, point.Y, Me.ClientSize.Width, Me.ClientSize.Height)
            g.DrawImage(m_OriginalImage, DestRect, SrcRect, GraphicsUnit.Pixel)
            If selected = True Then 'If the particle is selected in CytoPictures then he's drawn transparent blue
                Dim bm As New Bitmap(ClientSize.Width, ClientSize.Height)
                Dim gr As Graphics = Graphics.FromImage(bm)
                gr.Clear(Color.Blue)
                Dim ia As New ImageAttributes
                ' The identity matrix, except that alpha is scaled by 0.5, so the solid blue
                ' bitmap is drawn as a half-transparent tint over the whole client area.
                Dim ptsArray As Single()() = {New Single() {1, 0, 0, 0, 0},
                                             New Single() {0, 1, 0, 0, 0},
                                             New Single() {0, 0, 1, 0, 0},
                                             New Single() {0, 0, 0, 0.5, 0},
                                             New Single() {0, 0, 0, 0, 1}}
                Dim cmu As New ColorMatrix(ptsArray)

                ia.SetColorMatrix(cmu, ColorMatrixFlag.Default,
                             ColorAdjustType.Bitmap)
                g.DrawImage(bm, New Rectangle(0, 0, DestRect.Width,
                            DestRect.Height), 0, 0, DestRect.Width, DestRect.Height, GraphicsUnit.Pixel, ia)
                ia.Dispose()
                gr.Dispose()
                bm.Dispose()
            End If
            If myPointerMode = pointerMode.selectionMode OrElse My.Computer.Keyboard.CtrlKeyDown Then
                g.DrawRectangle(m_Select_Pen, Me.Selected_Rectangle)
            End If

            ' The tape shows only during a measure-mode drag; holding Ctrl turns the same drag
            ' into a selection box.
            If myPointerMode = pointerMode.measureMode And dragging = True And Not My.Computer.Keyboard.CtrlKeyDown Then
                DrawMeasuringTape(g)
            End If
            If drawScale = True Then
                DrawScalebar(g, m_OriginalImage.Width, ZoomFactor, _Cytosettings.iif.ImageScaleMuPerPixel, f, 5)
            End If
            If drawWidth = True Then
                DrawWidthTape(g, m_ZoomFactor)
            End If

        End If
    End Sub
    Public Sub RotateFlip(ByVal RotateFlipType As RotateFlipType)
        If Not m_OriginalImage Is Nothing Then
            ' Changes the stored bitmap itself, not just how it is displayed.
            m_OriginalImage.RotateFlip(RotateFlipType)
            Invalidate
        End If
    End Sub

    ''' <summary>
    ''' Converts control size to image pixels: an 800x600 control at zoom 2 shows a 400x300 window
    ''' of the image.
    ''' </summary>
    Private Sub ComputeDrawingArea()
        m_DrawHeight = (Height / m_ZoomFactor)
        m_DrawWidth = (Width / m_ZoomFactor)
    End Sub
    ''' <summary>
    ''' Every pointer mode starts a drag here. Setting pt2 equal to pt1 lets MouseUp tell a click
    ''' from a drag, and m_StartPoint is the anchor for panning.
    ''' </summary>
    Private Sub ImageViewer_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
        If dragging = False Then
            pt1 = e.Location
            pt2 = pt1
            dragging = True
        End If

        If Not m_OriginalImage Is Nothing Then
            Selected_Rectangle = Nothing
            m_StartPoint = New Point(e.X, e.Y)
            ' Taking focus lets this control receive the wheel events handled by
            ' ImageViewer_MouseWheel.
            Me.Focus
        End If
    End Sub
    Private Sub ImageViewer_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove
        Dim yo As Integer
        Dim xo As Integer
        If Not m_OriginalImage Is Nothing Then
            If (myPointerMode = pointerMode.selectionMode OrElse My.Computer.Keyboard.CtrlKeyDown) And dragging = True Then
                pt2 = e.Location
                yo = (Math.Abs(pt1.Y - pt2.Y))
                xo = (Math.Abs(pt1.X - pt2.X))
                Dim X As Integer
                ' The two corners are normalised so the rectangle's width and height are never
                ' negative. Example: pt1 (50,80) and pt2 (20,100) give X=20, Y=80, width 30,
                ' height 20.
                If (pt1.X <= pt2.X) Then
                    X = pt1.X
                Else
                    X = pt2.X
                End If
                Dim Y As Integer
                If (pt1.Y <= pt2.Y) Then
                    Y = pt1.Y
                Else
                    Y = pt2.Y
                End If
                m_Select_Rect = New Rectangle(X, Y, xo, yo)
                Invalidate
            ElseIf myPointerMode = pointerMode.measureMode And dragging = True Then
                pt2 = e.Location
                Invalidate
            ElseIf myPointerMode = pointerMode.panMode And dragging = True Then
                ' Drag the image
                Dim newX As Integer
                Dim newY As Integer
                newX = (m_StartPoint.X - e.X)
                newY = (m_StartPoint.Y - e.Y)
                ' Mouse movement in client pixels is divided by zoom to get image pixels: dragging
                ' 20 px left at zoom 2 moves the origin 10 pixels right, so the image follows the
                ' cursor.
                m_Origin.X = m_Origin.X + (newX / m_ZoomFactor)
                m_Origin.Y = m_Origin.Y + (newY / m_ZoomFactor)
                CheckBounds
                ' The anchor is moved forward so each move event applies only its own step, not
                ' the total distance since mouse-down.
                m_StartPoint.X = e.X
                m_StartPoint.Y = e.Y
                Invalidate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clamps the origin to the range from 0 to image size minus visible size. The negative checks
    ''' are repeated at the end for images smaller than the view. Example: an image 300 wide in an
    ''' 800-wide client at zoom 1 gives an upper bound of -500, which the last check raises to 0.
    ''' </summary>
    Private Sub CheckBounds()
        If Not m_OriginalImage Is Nothing Then
            If m_Origin.X < 0 Then
                m_Origin.X = 0
            End If
            If m_Origin.Y < 0 Then
                m_origin.Y = 0
            End If
            If m_origin.X > m_originalImage.Width - (ClientSize.Width / m_zoomFactor) Then
                m_Origin.X = m_originalImage.Width - (ClientSize.Width / m_zoomFactor)
            End If
            If m_Origin.Y > m_OriginalImage.Height - (ClientSize.Height / m_ZoomFactor) Then
                m_Origin.Y = m_OriginalImage.Height - (ClientSize.Height / m_ZoomFactor)
            End If
            If m_Origin.X < 0 Then
                m_Origin.X = 0
            End If
            If m_Origin.Y < 0 Then
                m_Origin.Y = 0
            End If
        End If
    End Sub

    Private Sub DrawingBoard_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        Dim xo As Integer
        Dim yo As Integer
        If Not m_OriginalImage Is Nothing Then
            ' A selection zoom needs pt2 to have moved during the drag; anything else counts as a
            ' click.
            If dragging = True And (myPointerMode = pointerMode.selectionMode OrElse My.Computer.Keyboard.CtrlKeyDown = True) And pt1.Equals(pt2) = False Then
                pt2 = e.Location
                dragging = False
                yo = (Math.Abs(pt1.Y - pt2.Y))
                xo = (Math.Abs(pt1.X - pt2.X))
                Dim X As Integer
                If (pt1.X <= pt2.X) Then
                    X = pt1.X
                Else
                    X = pt2.X
                End If
                Dim Y As Integer
                If (pt1.Y <= pt2.Y) Then
                    Y = pt1.Y
                Else
                    Y = pt2.Y
                End If
                Selected_Rectangle = New Rectangle(X, Y, xo, yo)
                ZoomSelection
            Else
                ' Alt+click repeats the last zoom command. _myZoomMode starts as OriginalSize, so
                ' before any zoom command it resets to 1:1.
                If (My.Computer.Keyboard.AltKeyDown = True) Then
                    If _myzoommode = zoomMode.ZoomToFit Then
                        ZoomToFit()
                    ElseIf _myzoommode = zoomMode.OriginalSize Then
                        ZoomToOriginal()
                    End If
                End If
                dragging = False
            End If
        End If
    End Sub

    Private Sub ZoomSelection()
        If Not m_originalImage Is Nothing Then
            Dim orig As Point
            Dim zoom As Double
            Try
                ' Converts the selection's top-left from client pixels to image pixels. The zoom
                ' is chosen so the rectangle's longer side fills the matching client dimension.
                ' Example: zoom 1, origin (0,0), selection (100,50,200,100) and an 800-wide client
                ' give origin (100,50) and zoom 800/200 = 4.
                orig = New Point(Origin.X + CInt((1 / ZoomFactor) * Selected_Rectangle.X), Origin.Y + CInt((1 / ZoomFactor) * Selected_Rectangle.Y))
                If Selected_Rectangle.Width > Selected_Rectangle.Height Then
                    zoom = ClientSize.Width / (Selected_Rectangle.Width / ZoomFactor)
                Else
                    zoom = ClientSize.Height / (Selected_Rectangle.Height / ZoomFactor)
                End If
                ' Origin is set before ZoomFactor so that the setter's CheckBounds clamps the new
                ' origin.
                Origin = orig
                ZoomFactor = zoom

            Catch ex As Exception
                Throw
            End Try
            Selected_Rectangle = Nothing
        End If
    End Sub

    Private Sub ImageViewer_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseWheel
        If ZoomOnMouseWheel = True AndAlso myPointerMode <> pointerMode.passive Then
            ' Only the sign of Delta is used, so each wheel event is one 10% step; passive mode
            ' turns wheel zoom off.
            If (e.Delta > 0) Then
                ZoomImage(TRUE)
            ElseIf (e.Delta < 0) Then
                ZoomImage(FALSE)
            End If
        End If
    End Sub


    Private Sub DrawingBoard_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ComputeDrawingArea
    End Sub
    Private Property Selected_Rectangle As Rectangle
        Get
            return m_Select_Rect
        End Get
        Set(ByVal Value As Rectangle)
            ' Setting the rectangle to Nothing gives the empty rectangle, so nothing visible is
            ' drawn.
            m_Select_Rect = Value
            Invalidate
        End Set
    End Property

    Private Sub DrawWidthTape(ByRef g As Graphics, zoomfactor As Double)
        ' Needs at least two points. Each point is scaled from image pixels to client pixels by
        ' multiplying by zoom.
        Dim p() As Point = getWidthPoints(m_OriginalImage)
        For i = 0 To p.Length - 1
            p(i).X *= zoomfactor
            p(i).Y *= zoomfactor
        Next
        DrawMeasuringTape(g, p(0), p(1),Color.Yellow)
    End Sub

    Public Sub DrawMeasuringTape(g As Graphics,p1 As Point,p2 As Point,color as Color)
        g.SmoothingMode = SmoothingMode.HighQuality
        m_Measure_Pen.Dispose()
        ' The pen is replaced on each call so the requested colour is used.
        m_Measure_Pen = New Pen(color, 1)
        g.DrawEllipse(m_Measure_Pen, p1.X - 3, p1.Y - 3, 6, 6)
        g.DrawLine(m_Measure_Pen, p1.X, p1.Y, p2.X, p2.Y)
        g.DrawEllipse(m_Measure_Pen, p2.X - 3, p2.Y - 3, 6, 6)
        Dim text As String
        ' The client-pixel length is divided by zoom and multiplied by micrometres per pixel, then
        ' rounded. Example: (0,0) to (30,40) is 50 px; at zoom 2 and 0.5 µm/px that is 12.5, which
        ' rounds half-to-even to 12.
        text = Math.Round(Math.Sqrt((p1.X - p2.X) ^ 2 + (p1.Y - p2.Y) ^ 2) * _Cytosettings.iif.ImageScaleMuPerPixel * 1 / m_ZoomFactor) & " " & mu & "m"

        Dim lengthtext As String
        lengthtext = text
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        stringsize = g.MeasureString(lengthtext, f)
        ' The label is centred on the midpoint of the tape.
        g.DrawString(lengthtext, f, System.Drawing.Brushes.White, CInt((p1.X + p2.X) / 2 - stringsize.Width / 2), CInt((p1.Y + p2.Y) / 2 - stringsize.Height / 2))
    End Sub

    Private Sub DrawMeasuringTape(g As Graphics)
        ' Draws the live drag from pt1 to pt2 in white.
        DrawMeasuringTape(g,pt1, pt2,Color.White)
    End Sub

    Public Property ShowScaleBar As Boolean
        Get
            return drawScale
        End Get
        Set(value As Boolean)
            drawScale = value
            Invalidate
        End Set
    End Property

    Public Property ShowParticleWidth As Boolean
        Get
            Return drawWidth
        End Get
        Set(value As Boolean)
            ' No Invalidate call here, so the change appears at the next repaint.
            drawWidth = value
        End Set
    End Property

    ' Overrides from UserControl
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Background erasing is turned off, so areas the image does not cover (centring offsets,
        ' small images) must be cleared here.
        e.Graphics.Clear(BackColor)
        DrawImage(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        ' DestRect and the drawing area follow the new client size.
        DestRect = new Rectangle(0,0,Me.ClientSize.Width, Me.ClientSize.Height)
        ComputeDrawingArea
        MyBase.OnSizeChanged(e)
    End Sub

    ''' <summary>
    ''' DrawImage tints the view blue while this is True; setting it does not repaint the control.
    ''' </summary>
    Public selected as boolean
End Class
End Namespace
