' Renders a 3-D scatter plot of colored points inside a WinForms control, using OpenTK's
' fixed-function OpenGL, with axes, an optional background box, a cross-shaped marker and
' QuickFont axis labels. Callers pass points in through setDots or addRealtimeDots, which
' normalize them into the unit cube under _dotsLock and signal events. A background thread wakes
' on those events, or every 100 ms, and posts render to the UI thread, which rebuilds the dot
' display list when new points arrived and then replays all lists. init must run once after the
' control exists, because it makes the GL context current, compiles the display lists and only
' then starts the render thread. Mouse drags, the wheel and the P, B and L keys change the view
' angles, field of view, projection and display options, and each requests a redraw.
Imports System.Threading
Imports System.Windows.Forms
Imports log4net
Imports OpenTK.Graphics.OpenGL
Imports OpenTK
Imports OpenTK.Graphics
Imports QuickFont

Partial Public Class ScatterPlot3D
    Inherits UserControl

    ''' <summary>
    ''' Logger named after this class; it records display-list rebuilds and errors caught in the
    ''' render loop.
    ''' </summary>
    Private Shared _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Multiplying by this turns degrees into radians, so the field-of-view limits below are in
    ''' radians (5° is about 0.087, 90° about 1.571).
    ''' </summary>
    Const DEGREE_RAD As Double = Math.PI / 180
    Const MIN_FIELD_OF_VIEW As Double = 5 * DEGREE_RAD
    Const MAX_FIELD_OF_VIEW As Double = 90 * DEGREE_RAD
    ''' <summary>
    ''' Vertical field of view in radians, starting at 45°. The mouse wheel changes it within the
    ''' limits above, and RenderMarker scales the marker by it.
    ''' </summary>
    Dim _fieldOfView As Double = MathHelper.PiOver4

    ' The camera orbits its target.
    ' Support keeps the camera upright, i.e. data space and world space Y and Z align
    Dim _cameraPos As New Vector3(0.9, 0.9, 2.0) ' Where the camera is
    ''' <summary>
    ''' The centre of the normalized unit cube, so the rotations in render turn the data about its
    ''' middle.
    ''' </summary>
    Dim _cameraTarget As New Vector3(0.5, 0.5, 0.5) ' Where the camera is looking
    ''' <summary>
    ''' Negated copy of the target that render uses to translate back after rotating. It is computed
    ''' once, so it must be updated whenever _cameraTarget changes.
    ''' </summary>
    Dim _inverseCameraTarget As Vector3 = -1 * _cameraTarget
    Dim _cameraUp As New Vector3(0, 1.0, 0) ' Which way up the camera deems to be

    ' Pitch is the amount the camera is above the target, ie redial latitude.  Ranges in 
    ' -90..+90 deg where -90 is below the target, 0 level with and +90 above.
    ' Yaw is the amount round the target the camera is, i.e. longitude.
    ' 0 is from the positive X axis, +90 is from the positive Z axis, etc.
    Dim _camPitch As Double = 0.0       ' range: -90..+90
    Dim _camYaw As Double = 0.0         ' range; -180..+180
    ''' <summary>
    ''' During a left drag, the angles reached before the drag sit in the Start fields and the
    ''' drag's own offset sits in the plain fields. render always adds the two, and MouseUp folds
    ''' them back into the plain fields.
    ''' </summary>
    Dim _camPitchStart As Double = 0.0       ' range: -90..+90
    Dim _camYawStart As Double = 0.0         ' range; -180..+180
    Dim _camRoll As Double = 0.0        ' Anti-clockwise rotation of the up vector
    Dim _camRollStart As Double = 0.0        ' Anti-clockwise rotation of the up vector

    ' Perspective or othographic projection
    Dim _perpectiveProjection As Boolean = True

    Property xAxisLabel As String = "X"
    Property yAxisLabel As String = "Y"
    Property zAxisLabel As String = "Z"
    Private _antiAliasing As Boolean = False
    ''' <summary>
    ''' Mouse position, in pixels, where the current left drag began.
    ''' </summary>
    Dim startX As Double = 0.0
    Dim startY As Double = 0.0
    Dim distance As Double = 4.0

    ''' <summary>
    ''' Points in normalized 0..1 coordinates; Nothing means no dots are drawn. It is replaced and
    ''' filled only under _dotsLock.
    ''' </summary>
    Dim _dots() As Point3D
    Dim _dotsLock As New Object
    ''' <summary>
    ''' The render loop keeps running while this is set; resetting it makes the loop exit at its
    ''' next check.
    ''' </summary>
    Dim _renderActive As New ManualResetEvent(initialState:=True)
    ''' <summary>
    ''' Auto-reset, so each wait in the render loop consumes one request. Starting signalled gives
    ''' an immediate first frame.
    ''' </summary>
    Dim _renderEvent As New AutoResetEvent(initialState:=True)
    ''' <summary>
    ''' Set when _dots changes. render tests it without blocking and rebuilds the dot display list
    ''' only then; starting signalled makes the first frame build the list.
    ''' </summary>
    Dim _newParticlesEvent As New AutoResetEvent(initialState:=True)
    Dim _newMarkerEvent As New AutoResetEvent(initialState:=True)
    ''' <summary>
    ''' Marker position, already mapped by DrawMarker into the same 0..1 space as the dots.
    ''' </summary>
    Dim _markerPos As New Point3D

    ''' <summary>
    ''' Milliseconds the render thread sleeps after each posted frame, which limits how often render
    ''' is queued.
    ''' </summary>
    Dim _refreshRate As Integer = 10
    Dim _renderThread As Thread

    ''' <summary>
    ''' OpenGL display-list ids. They start at 1 because 0 is not a valid list name, so dots is 2,
    ''' surrounding 3 and marker 4.
    ''' </summary>
    Private Enum listNames
        axis = 1
        dots
        surrounding
        marker
    End Enum
    ''' <summary>
    ''' Capacity of the ring buffer that addRealtimeDots fills; init sets it to 100000.
    ''' </summary>
    Dim maxnumber As Integer
    ''' <summary>
    ''' Index in _dots where the next real-time batch is written.
    ''' </summary>
    Dim partPointer As Integer
    Dim _labelFont As QFont
    Public Property EnableLabels As Boolean = True

    Public Sub New()
        ' Fix for a Windows bug that returns false for Graphics.IsHardwareAccelerated when
        ' multiple OpenGLControls are created in the same thread.

        OpenTK.Graphics.GraphicsContext.ShareContexts = False

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must be called once after the control is created. MakeCurrent binds GLControl1's context to
    ''' the calling thread, so all GL state and the display lists are created in that context. The
    ''' thread is started last so that render never replays a list that has not been compiled yet.
    ''' </summary>
    Sub init(antiAliasing As Boolean, refresh_ms As Integer, startWithRandomDots As Boolean)
        maxnumber = 100000
        _refreshRate = refresh_ms
        _antiAliasing = antiAliasing
        _renderThread = New Thread(AddressOf renderLoop)
        _renderThread.IsBackground = True

        GLControl1.MakeCurrent()
        ' setup settings
        If _antiAliasing Then
            GL.Hint(HintTarget.LineSmoothHint, HintMode.Nicest)
            GL.Enable(EnableCap.LineSmooth)
        End If

        GL.Enable(EnableCap.DepthTest)

        GL.ClearColor(Color.Black)
        ' Standard alpha blending: the source is weighted by its alpha and the destination by one
        ' minus it. The marker's half-transparent purple relies on this.
        GL.BlendFunc(BlendingFactorSrc.SrcAlpha, BlendingFactorDest.OneMinusSrcAlpha)
        GL.Enable(EnableCap.Blend)

        If startWithRandomDots Then
            ' Random dots are already in 0..1, so they are not normalized.
            createRandomDots()
        End If

        CreateAxisList()
        CreateSurroundingList()
        CreateMarkerList()
        ' Sets the viewport and projection now, since a Resize event may not have fired yet.
        openGLCtrl1_Resize(GLControl1, System.EventArgs.Empty)

        ' test quickfont
        _labelFont = New QFont("C:\Windows\Fonts\times.ttf", 12, New QFontBuilderConfiguration(False))

        _renderThread.Start()
    End Sub

    ReadOnly Property AntiAliasing As Boolean
        Get
            Return _antiAliasing
        End Get
    End Property

    ''' <summary>
    ''' Compiles the axes once into list 1. The geometry never changes, so render only replays the
    ''' list.
    ''' </summary>
    Private Sub CreateAxisList()
        GL.NewList(listNames.axis, ListMode.Compile)

        CreateAxis()

        GL.EndList()
    End Sub
    Private Sub CreateAxis()
        CreateAxis(1.0F, Color.White, Color.Gray)
    End Sub

    ''' <summary>
    ''' Draws three lines of length size from the origin along X, Y and Z, then tick marks on each.
    ''' Major ticks sit every size/5 and stick out size/50 diagonally into the other two axes.
    ''' Inside each interval, ten minor ticks of height size/100 are spaced logarithmically. For
    ''' size 1, the interval ending at 0.4 gets minor ticks at 0.2 + log10(o) * 0.2, which gives
    ''' 0.2, about 0.260, about 0.295, and so on up to 0.4 at o = 10.
    ''' </summary>
    Private Sub CreateAxis(size As Single, axisColor As Color, rulerColor As Color)
        GL.LineWidth(2.0F)
        GL.Color4(axisColor)

        GL.Begin(BeginMode.Lines)

        GL.Vertex3(0, 0, 0)
        GL.Vertex3(size, 0.0F, 0.0F)

        GL.Vertex3(0, 0, 0)
        GL.Vertex3(0.0F, size, 0.0F)

        GL.Vertex3(0, 0, 0)
        GL.Vertex3(0.0F, 0.0F, size)

        GL.End()
        ' Ticks are drawn with thinner lines than the axes, in the ruler color.
        GL.LineWidth(1.0F)
        GL.Color3(rulerColor)
        GL.Begin(BeginMode.Lines)

        Dim length1 As Single = size / 50.0F
        Dim length2 As Single = size / 100.0F
        Dim numberTics As Integer = 5

        ' Ticks along X. The Y and Z loops below are the same, with the coordinates permuted.
        For f As Single = size / numberTics To size Step size / numberTics
            GL.Vertex3(f, 0.0F, 0.0F)
            GL.Vertex3(f, length1, length1)
            For o As Integer = 1 To 10
                Dim subtick As Single = f - size / numberTics + Math.Log10(o) * (size / numberTics)
                GL.Vertex3(subtick, 0.0F, 0.0F)
                GL.Vertex3(subtick, length2, length2)
            Next
        Next

        For f As Single = size / numberTics To size Step size / numberTics
            GL.Vertex3(0.0F, f, 0.0F)
            GL.Vertex3(length1, f, length1)
            For o As Integer = 1 To 10
                Dim subtick As Single = f - size / numberTics + Math.Log10(o) * (size / numberTics)
                GL.Vertex3(0.0F, subtick, 0.0F)
                GL.Vertex3(length2, subtick, length2)
            Next
        Next

        For f As Single = size / numberTics To size Step size / numberTics
            GL.Vertex3(0.0F, 0.0F, f)
            GL.Vertex3(length1, length1, f)
            For o As Integer = 1 To 10
                Dim subtick As Single = f - size / numberTics + Math.Log10(o) * (size / numberTics)
                GL.Vertex3(0.0F, 0.0F, subtick)
                GL.Vertex3(length2, length2, subtick)
            Next
        Next

        GL.End()
    End Sub

    ''' <summary>
    ''' Draws a unit cube centred at the origin, with each of its six faces in its own color.
    ''' </summary>
    Private Sub Cube()
        GL.Begin(BeginMode.Quads)

        GL.Color3(Color.Green)
        GL.Vertex3(0.5, 0.5, -0.5)
        GL.Vertex3(-0.5, 0.5, -0.5)
        GL.Vertex3(-0.5, 0.5, 0.5)
        GL.Vertex3(0.5, 0.5, 0.5)

        GL.Color3(Color.Orange)
        GL.Vertex3(0.5, -0.5, 0.5)
        GL.Vertex3(-0.5, -0.5, 0.5)
        GL.Vertex3(-0.5, -0.5, -0.5)
        GL.Vertex3(0.5, -0.5, -0.5)

        GL.Color3(Color.Red)
        GL.Vertex3(0.5, 0.5, 0.5)
        GL.Vertex3(-0.5, 0.5, 0.5)
        GL.Vertex3(-0.5, -0.5, 0.5)
        GL.Vertex3(0.5, -0.5, 0.5)

        GL.Color3(0.5, 0.5, 0.0)
        GL.Vertex3(0.5, -0.5, -0.5)
        GL.Vertex3(-0.5, -0.5, -0.5)
        GL.Vertex3(-0.5, 0.5, -0.5)
        GL.Vertex3(0.5, 0.5, -0.5)

        GL.Color3(0.0, 0.0, 0.5)
        GL.Vertex3(-0.5, 0.5, 0.5)
        GL.Vertex3(-0.5, 0.5, -0.5)
        GL.Vertex3(-0.5, -0.5, -0.5)
        GL.Vertex3(-0.5, -0.5, 0.5)

        GL.Color3(Color.LimeGreen)
        GL.Vertex3(0.5, 0.5, -0.5)
        GL.Vertex3(0.5, 0.5, 0.5)
        GL.Vertex3(0.5, -0.5, 0.5)
        GL.Vertex3(0.5, -0.5, -0.5)
        GL.End()

    End Sub

    ''' <summary>
    ''' ReDim with upper bound 1000 gives 1001 points. Their coordinates come from Rnd in 0..1 and
    ''' their colors are random and opaque, so they already lie in the plot's unit cube. Setting
    ''' both events makes the next render rebuild the dot list.
    ''' </summary>
    Sub createRandomDots()
        ReDim _dots(1000)

        For i = 0 To _dots.Length - 1
            _dots(i).x = Rnd()
            _dots(i).y = Rnd()
            _dots(i).z = Rnd()
            _dots(i).Color = Color.FromArgb(CInt(Rnd() * 255), CInt(Rnd() * 255), CInt(Rnd() * 255))
        Next

        _newParticlesEvent.Set()
        _renderEvent.Set()
    End Sub

    Public Sub addRealtimeDots(p() As Point3D)
        ' The lock is the same one CreateDots holds while it reads.
        SyncLock _dotsLock
            ' The first batch of a new buffer sets the scaling and later batches are mapped by the
            ' same scaling, so all points in the buffer share one frame. The caller's array is
            ' changed in place.
            Normalize(p, _dots IsNot Nothing AndAlso _dots.Length = maxnumber)
            ' Allocates the maxnumber-sized ring only when the buffer is missing or was given
            ' another length by setDots. The scaling decision on the line above tests the same
            ' condition.
            If _dots Is Nothing OrElse _dots.Length <> maxnumber Then
                ReDim _dots(maxnumber - 1)
            End If

            ' At most maxnumber points are taken, from the start of p. With maxnumber
            ' 100000, a batch of 250000 copies its first 100000.
            Dim length As Integer = Math.Min(p.Length, maxnumber)
            Dim len1 As Integer = length
            ' When the batch runs past the end, the first part fills partPointer..maxnumber-1 and
            ' the rest wraps to index 0. With maxnumber 100000, partPointer 99000 and 3000 points,
            ' 1000 go to 99000..99999, then partPointer becomes 2000 and points 1000..2999 go to
            ' 0..1999.
            If length + partPointer > maxnumber Then
                len1 = maxnumber - partPointer
            End If
            Array.ConstrainedCopy(p, 0, _dots, partPointer, len1)
            ' Mod binds tighter than +, so this adds len1 itself. After a batch that ends exactly
            ' at the buffer end, partPointer equals maxnumber. The next batch then gets len1 0 and
            ' is written entirely from index 0.
            partPointer = partPointer + len1 Mod maxnumber
            If len1 < length Then
                partPointer = length - len1
                Array.ConstrainedCopy(p, len1, _dots, 0, partPointer)
            End If
            _newParticlesEvent.Set()
            _renderEvent.Set()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Setting _dots to Nothing makes the next render compile an empty dot list. When the buffer is
    ''' already Nothing, no event is signalled.
    ''' </summary>
    Public Sub clearDots()
        If _dots IsNot Nothing Then
            SyncLock _dotsLock
                _dots = Nothing
            End SyncLock
            _newParticlesEvent.Set()
            _renderEvent.Set()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the caller's array itself and normalizes it in place, so the caller sees 0..1 values
    ''' afterwards. The scaling computed here also applies to later DrawMarker calls. If the array
    ''' has exactly maxnumber elements, later addRealtimeDots batches keep this scaling and write
    ''' into this same array.
    ''' </summary>
    Sub setDots(p() As Point3D)

        GLControl1.MakeCurrent()
        SyncLock _dotsLock
            _dots = p
            Normalize(_dots)
        End SyncLock
        _newParticlesEvent.Set()
        _renderEvent.Set()
    End Sub

    ''' <summary>
    ''' These six fields map data into the unit cube. All dots and the marker share them, and
    ''' CalculateScaling is the only code that writes them.
    ''' </summary>
    Private _xStart As Double
    Private _xScale As Double
    Private _yStart As Double
    Private _yScale As Double
    Private _zStart As Double
    Private _zScale As Double

    ''' <summary>
    ''' Per axis, start is the minimum and scale is max - min. For x values 2..6 that gives start 2
    ''' and scale 4, so x = 5 maps to 0.75. NaN and infinite coordinates are overwritten with 0 in
    ''' the caller's array before they are counted. An axis whose values are all equal gets a scale
    ''' of 1. With keepScaling the values are only cleaned and the scaling stays.
    ''' </summary>
    Private Sub CalculateScaling(dots() As Point3D, Optional keepScaling As Boolean = False)
        If dots IsNot Nothing Then
            Dim maxX As Double = Double.MinValue
            Dim maxY As Double = Double.MinValue
            Dim maxZ As Double = Double.MinValue
            Dim minX As Double = Double.MaxValue
            Dim minY As Double = Double.MaxValue
            Dim minZ As Double = Double.MaxValue
            ' Bad values are replaced before the min/max checks, so they count as 0 when the range
            ' is found.
            For i = 0 To dots.Length - 1
                If Single.IsNaN(dots(i).x) Or Single.IsInfinity(dots(i).x) Then dots(i).x = 0.0
                If Single.IsNaN(dots(i).y) Or Single.IsInfinity(dots(i).y) Then dots(i).y = 0.0
                If Single.IsNaN(dots(i).z) Or Single.IsInfinity(dots(i).z) Then dots(i).z = 0.0

                If (dots(i).x > maxX) Then maxX = dots(i).x
                If (dots(i).x < minX) Then minX = dots(i).x

                If (dots(i).y > maxY) Then maxY = dots(i).y
                If (dots(i).y < minY) Then minY = dots(i).y

                If (dots(i).z > maxZ) Then maxZ = dots(i).z
                If (dots(i).z < minZ) Then minZ = dots(i).z
            Next
            ' With keepScaling, the min and max found above are discarded.
            If keepScaling Then Return

            _xStart = minX
            _xScale = maxX - minX
            _yStart = minY
            _yScale = maxY - minY
            _zStart = minZ
            _zScale = maxZ - minZ
            ' Prevents division by zero in Normalize; an axis whose values are all 5 then maps
            ' every point to 0.
            If _xScale = 0 Then _xScale = 1
            If _yScale = 0 Then _yScale = 1
            If _zScale = 0 Then _zScale = 1
        Else
            ' Without points the mapping is the identity: start 0, scale 1.
            _xStart = 0
            _xScale = 1
            _yStart = 0
            _yScale = 1
            _zStart = 0
            _zScale = 1
        End If
    End Sub

    ''' <summary>
    ''' Maps one point on each axis as (value minus start) divided by scale. With start 2 and scale
    ''' 4, 6 maps to 1 and 0 maps to -0.5, so points outside the range used for the scaling land
    ''' outside the unit cube.
    ''' </summary>
    Private Sub Normalize(ByRef p As Point3D)
        p.x = (p.x - _xStart) / _xScale
        p.y = (p.y - _yStart) / _yScale
        p.z = (p.z - _zStart) / _zScale
    End Sub
    ''' <summary>
    ''' Cleans the values and, unless keepScaling, rescales, then maps each element in place in the
    ''' caller's array.
    ''' </summary>
    Private Sub Normalize(dots() As Point3D, Optional keepScaling As Boolean = False)
        If dots IsNot Nothing Then
            CalculateScaling(dots, keepScaling)

            For i = 0 To dots.Length - 1
                Normalize(dots(i))
            Next

        End If
    End Sub

    ''' <summary>
    ''' Replays the compiled lists in order, drawing the background first when the DrawBackground
    ''' setting is on.
    ''' </summary>
    Private Sub drawLists()
        If My.Settings.DrawBackground Then GL.CallList(listNames.surrounding)
        GL.CallList(listNames.axis)
        GL.CallList(listNames.dots)

        GL.Flush()
    End Sub

    Private Const MARKER_SCALE_FACTOR As Double = 0.2

    ''' <summary>
    ''' Draws the marker list at p in half-transparent purple. The scale is 0.2 * fieldOfView /
    ''' (π/4): 0.2 at the default 45°, about 0.022 at the 5° minimum and 0.4 at 90°, so the marker
    ''' keeps roughly the same on-screen size as the wheel zooms. Push and PopMatrix keep this
    ''' translation and scale away from the labels drawn next.
    ''' </summary>
    Private Sub RenderMarker(p As Point3D)
        GL.PushMatrix()

        GL.Translate(p.x, p.y, p.z)
        GL.Color4(Color.FromArgb(128, Color.Purple))

        Dim factor = MathHelper.PiOver4 / _fieldOfView


        GL.Scale(MARKER_SCALE_FACTOR / factor, MARKER_SCALE_FACTOR / factor, MARKER_SCALE_FACTOR / factor)
        GL.CallList(listNames.marker)

        GL.PopMatrix()

        GL.Flush()
    End Sub

    ''' <summary>
    ''' Three indices into a vertex array, forming one triangle.
    ''' </summary>
    Public Structure TrianglePoints
        Public P1, P2, P3 As Integer
        Public Sub New(pp1 As Integer, pp2 As Integer, pp3 As Integer)
            P1 = pp1
            P2 = pp2
            P3 = pp3
        End Sub
    End Structure


    ''' <summary>
    ''' 32 vertices. They describe three bars crossing at the origin, one along each axis, each 0.2
    ''' long and 0.01 thick, plus the eight corners of the small cube where the bars meet.
    ''' </summary>
    Shared KRUIS_POINTS() As Vector3 = {New Vector3(-0.1!, -0.005!, -0.005!),
                                        New Vector3(-0.1!, -0.005!, 0.005!),
                                        New Vector3(-0.1!, 0.005!, -0.005!),
                                        New Vector3(-0.1!, 0.005!, 0.005!),
                                        New Vector3(-0.005!, -0.1!, -0.005!),
                                        New Vector3(-0.005!, -0.1!, 0.005!),
                                        New Vector3(-0.005!, -0.005!, -0.1!),
                                        New Vector3(-0.005!, -0.005!, -0.005!),
                                        New Vector3(-0.005!, -0.005!, 0.005!),
                                        New Vector3(-0.005!, -0.005!, 0.1!),
                                        New Vector3(-0.005!, 0.005!, -0.1!),
                                        New Vector3(-0.005!, 0.005!, -0.005!),
                                        New Vector3(-0.005!, 0.005!, 0.005!),
                                        New Vector3(-0.005!, 0.005!, 0.1!),
                                        New Vector3(-0.005!, 0.1!, -0.005!),
                                        New Vector3(-0.005!, 0.1!, 0.005!),
                                        New Vector3(0.005!, -0.1!, -0.005!),
                                        New Vector3(0.005!, -0.1!, 0.005!),
                                        New Vector3(0.005!, -0.005!, -0.1!),
                                        New Vector3(0.005!, -0.005!, -0.005!),
                                        New Vector3(0.005!, -0.005!, 0.005!),
                                        New Vector3(0.005!, -0.005!, 0.1!),
                                        New Vector3(0.005!, 0.005!, -0.1!),
                                        New Vector3(0.005!, 0.005!, -0.005!),
                                        New Vector3(0.005!, 0.005!, 0.005!),
                                        New Vector3(0.005!, 0.005!, 0.1!),
                                        New Vector3(0.005!, 0.1!, -0.005!),
                                        New Vector3(0.005!, 0.1!, 0.005!),
                                        New Vector3(0.1!, -0.005!, -0.005!),
                                        New Vector3(0.1!, -0.005!, 0.005!),
                                        New Vector3(0.1!, 0.005!, -0.005!),
                                        New Vector3(0.1!, 0.005!, 0.005!)}

    ''' <summary>
    ''' Triangles over KRUIS_POINTS; every index lies in 0..31.
    ''' </summary>
    Shared KRUIS_TRIANGLES() As TrianglePoints = {New TrianglePoints(18, 22, 19),
                  New TrianglePoints(19, 22, 23),
                  New TrianglePoints(26, 27, 23),
                  New TrianglePoints(23, 27, 24),
                  New TrianglePoints(25, 21, 24),
                  New TrianglePoints(24, 21, 20),
                  New TrianglePoints(17, 16, 20),
                  New TrianglePoints(20, 16, 19),
                  New TrianglePoints(10, 6, 11),
                  New TrianglePoints(11, 6, 7),
                  New TrianglePoints(15, 14, 12),
                  New TrianglePoints(12, 14, 11),
                  New TrianglePoints(9, 13, 8),
                  New TrianglePoints(8, 13, 12),
                  New TrianglePoints(4, 5, 7),
                  New TrianglePoints(7, 5, 8),
                  New TrianglePoints(22, 10, 23),
                  New TrianglePoints(23, 10, 11),
                  New TrianglePoints(13, 25, 12),
                  New TrianglePoints(12, 25, 24),
                  New TrianglePoints(6, 18, 7),
                  New TrianglePoints(7, 18, 19),
                  New TrianglePoints(21, 9, 20),
                  New TrianglePoints(20, 9, 8),
                  New TrianglePoints(13, 9, 25),
                  New TrianglePoints(25, 9, 21),
                  New TrianglePoints(6, 10, 18),
                  New TrianglePoints(18, 10, 22),
                  New TrianglePoints(5, 4, 17),
                  New TrianglePoints(17, 4, 16),
                  New TrianglePoints(8, 5, 20),
                  New TrianglePoints(20, 5, 17),
                  New TrianglePoints(19, 16, 7),
                  New TrianglePoints(7, 16, 4),
                  New TrianglePoints(11, 14, 23),
                  New TrianglePoints(23, 14, 26),
                  New TrianglePoints(24, 27, 12),
                  New TrianglePoints(12, 27, 15),
                  New TrianglePoints(14, 15, 26),
                  New TrianglePoints(26, 15, 27),
                  New TrianglePoints(1, 3, 0),
                  New TrianglePoints(0, 3, 2),
                  New TrianglePoints(8, 1, 7),
                  New TrianglePoints(7, 1, 0),
                  New TrianglePoints(12, 3, 8),
                  New TrianglePoints(8, 3, 1),
                  New TrianglePoints(11, 2, 12),
                  New TrianglePoints(12, 2, 3),
                  New TrianglePoints(7, 0, 11),
                  New TrianglePoints(11, 0, 2),
                  New TrianglePoints(23, 30, 19),
                  New TrianglePoints(19, 30, 28),
                  New TrianglePoints(20, 29, 24),
                  New TrianglePoints(24, 29, 31),
                  New TrianglePoints(19, 28, 20),
                  New TrianglePoints(20, 28, 29),
                  New TrianglePoints(24, 31, 23),
                  New TrianglePoints(23, 31, 30),
                  New TrianglePoints(31, 29, 30),
                  New TrianglePoints(30, 29, 28)}

    ''' <summary>
    ''' Compiles the marker into list 4 once; RenderMarker positions and scales it each frame. The
    ''' list sets no color, so it takes whatever color is current.
    ''' </summary>
    Private Sub CreateMarkerList()
        GLControl1.MakeCurrent()

        GL.NewList(listNames.marker, ListMode.Compile)

        GL.PushMatrix()
        GL.Begin(BeginMode.Triangles)

        For i = 0 To KRUIS_TRIANGLES.Length - 1
            Dim t = KRUIS_TRIANGLES(i)
            GL.Vertex3(KRUIS_POINTS(t.P1))
            GL.Vertex3(KRUIS_POINTS(t.P2))
            GL.Vertex3(KRUIS_POINTS(t.P3))
        Next

        GL.End()
        GL.PopMatrix()
        GL.EndList()
    End Sub


    ''' <summary>
    ''' Applies the current data scaling, so the marker is given in the same units as the raw dots.
    ''' render draws the marker every frame from _markerPos, so the render event is the one that
    ''' matters here.
    ''' </summary>
    Sub DrawMarker(p As Point3D)
        Normalize(p)
        _markerPos = p
        _newMarkerEvent.Set()
        _renderEvent.Set()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread from render. It deletes list 2 and recompiles it from the current
    ''' _dots.
    ''' </summary>
    Private Sub CreateDotList()
        _log.Debug("CreateDotList()")
        GLControl1.MakeCurrent()
        GL.DeleteLists(listNames.dots, 1)
        GL.NewList(listNames.dots, ListMode.Compile)

        CreateDots()

        GL.EndList()
    End Sub

    ''' <summary>
    ''' Reads _dots under the lock, so setDots and addRealtimeDots cannot replace or fill the array
    ''' while it is being compiled. A color call is sent only when a point's color differs from the
    ''' previous point's, so a run of same-colored points costs one color change.
    ''' </summary>
    Private Sub CreateDots()
        SyncLock _dotsLock
            If Not _dots Is Nothing Then
                GL.PointSize(2.0F)
                GL.Begin(BeginMode.Points)

                Dim oldCol As Color = _dots(0).Color
                GL.Color4(oldCol)

                For i = 0 To _dots.Length - 1
                    If Not oldCol = _dots(i).Color Then
                        oldCol = _dots(i).Color
                        GL.Color4(oldCol)
                    End If
                    GL.Vertex3(_dots(i).x, _dots(i).y, _dots(i).z)
                Next

                GL.End()

            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Compiles the background box into list 3.
    ''' </summary>
    Private Sub CreateSurroundingList()
        GL.NewList(listNames.surrounding, ListMode.Compile)

        CreateSurrounding(60 / 2)

        GL.EndList()
    End Sub
    ''' <summary>
    ''' Draws six faces of a cube with half-size size (30 here). Each vertex has its own color,
    ''' which OpenGL blends across the face. The box is far larger than the unit cube and contains
    ''' the camera, so its inner faces form the backdrop.
    ''' </summary>
    Private Sub CreateSurrounding(size As Double)
        GL.Begin(BeginMode.Quads)

        GL.Color3(Color.Silver)
        GL.Vertex3(-size, -size, -size)

        GL.Color3(Color.Gray)
        GL.Vertex3(-size, size, -size)

        GL.Color3(Color.WhiteSmoke)
        GL.Vertex3(size, size, -size)

        GL.Color3(Color.Wheat)
        GL.Vertex3(size, -size, -size)


        GL.Color3(Color.Silver)
        GL.Vertex3(-size, -size, -size)

        GL.Color3(Color.Wheat)
        GL.Vertex3(size, -size, -size)

        GL.Color3(Color.Gray)
        GL.Vertex3(size, -size, size)

        GL.Color3(Color.WhiteSmoke)
        GL.Vertex3(-size, -size, size)


        GL.Color3(Color.Silver)
        GL.Vertex3(-size, -size, -size)

        GL.Color3(Color.WhiteSmoke)
        GL.Vertex3(-size, -size, size)

        GL.Color3(Color.Wheat)
        GL.Vertex3(-size, size, size)

        GL.Color3(Color.Gray)
        GL.Vertex3(-size, size, -size)


        GL.Color3(Color.WhiteSmoke)
        GL.Vertex3(-size, -size, size)

        GL.Color3(Color.Gray)
        GL.Vertex3(size, -size, size)

        GL.Color3(Color.Silver)
        GL.Vertex3(size, size, size)

        GL.Color3(Color.Wheat)
        GL.Vertex3(-size, size, size)


        GL.Color3(Color.Gray)
        GL.Vertex3(-size, size, -size)

        GL.Color3(Color.Wheat)
        GL.Vertex3(-size, size, size)

        GL.Color3(Color.Silver)
        GL.Vertex3(size, size, size)

        GL.Color3(Color.WhiteSmoke)
        GL.Vertex3(size, size, -size)


        GL.Color3(Color.Wheat)
        GL.Vertex3(size, -size, -size)

        GL.Color3(Color.WhiteSmoke)
        GL.Vertex3(size, size, -size)

        GL.Color3(Color.Silver)
        GL.Vertex3(size, size, size)

        GL.Color3(Color.Gray)
        GL.Vertex3(size, -size, size)

        GL.End()

    End Sub

    ''' <summary>
    ''' Runs on the background thread and only schedules frames. It waits up to 100 ms for a render
    ''' request, so frames are queued even when nothing changed. It then posts render to the UI
    ''' thread with BeginInvoke, because the GL context is used on that thread. The sleep afterwards
    ''' adds _refreshRate ms between posts.
    ''' </summary>
    Private Sub renderLoop()
        While _renderActive.WaitOne(0)
            _renderEvent.WaitOne(100)

            ' Checked again after the wait, so a stop during the 100 ms wait does not queue one
            ' more frame.
            If Not _renderActive.WaitOne(0) Then
                Exit While
            End If

            Try
                ' BeginInvoke needs a window handle. Errors from posting are logged and the loop
                ' continues.
                If Me.IsHandleCreated And Not Me.IsDisposed Then
                    BeginInvoke(
                        New VoidHandler(
                            Sub()
                                render()
                            End Sub))
                End If
            Catch ex As Exception
                _log.Error("Error in render loop!", ex)
            End Try
            Thread.Sleep(_refreshRate)
        End While
    End Sub

    ''' <summary>
    ''' The steps run in a fixed order under one model-view matrix: the view matrix, then the scene
    ''' rotation, then the dot rebuild, then the lists, the marker and the labels.
    ''' </summary>
    Private Sub render()
        GLControl1.MakeCurrent()

        GL.Clear(ClearBufferMask.ColorBufferBit Or ClearBufferMask.DepthBufferBit)

        ' Set the model view matrix.
        Dim modelViewMatrix1 As New Matrix4()
        ' LookAt from a fixed camera position. The user's rotation is applied to the scene below,
        ' not by moving the camera.
        modelViewMatrix1 = Matrix4.LookAt(_cameraPos, _cameraTarget, _cameraUp)

        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadMatrix(modelViewMatrix1)

        ' Translate, rotate, then translate back rotates the scene about _cameraTarget instead of
        ' the origin. The value named yaw turns about X and the one named pitch about Y, each as
        ' start plus current drag, in degrees.
        GL.Translate(_cameraTarget) ' Move the camera to the target
        GL.Rotate(_camYawStart + _camYaw, 1.0, 0.0, 0.0)
        GL.Rotate(_camPitchStart + _camPitch, 0.0, 1.0, 0.0)
        GL.Rotate(_camRollStart + _camRoll, 0.0, 0.0, 1.0)
        GL.Translate(_inverseCameraTarget) ' Move back from the target

        ' WaitOne(0) does not block and resets the auto-reset event, so the list is rebuilt once
        ' per change.
        If _newParticlesEvent.WaitOne(0) Then
            CreateDotList()
        End If
        drawLists()

        RenderMarker(_markerPos)

        ' quickfont text
        Dim scalingFactor = 0.006

        If EnableLabels Then
            GL.MatrixMode(MatrixMode.Modelview)
            GL.PushMatrix()
            ' Each label is placed at the tip of its axis (length 1), turned 180° about X and
            ' scaled by 0.006, so 100 font units become 0.6 scene units.
            GL.Translate(1, 0, 0)
            GL.Rotate(180, 1, 0, 0)
            GL.Scale(scalingFactor, scalingFactor, scalingFactor)
            _labelFont.Print(xAxisLabel)
            GL.PopMatrix()

            GL.PushMatrix()
            GL.Translate(0, 1, 0)
            GL.Rotate(180, 1, 0, 0)
            GL.Scale(scalingFactor, scalingFactor, scalingFactor)
            _labelFont.Print(yAxisLabel)
            GL.PopMatrix()

            GL.PushMatrix()
            GL.Translate(0, 0, 1)
            GL.Rotate(180, 1, 0, 0)
            GL.Scale(scalingFactor, scalingFactor, scalingFactor)
            _labelFont.Print(zAxisLabel)
            GL.PopMatrix()
        End If

        GL.Disable(EnableCap.Texture2D)  ' doesn't get disabled after font render.

        GLControl1.Invalidate()
        ' Shows the frame drawn into the back buffer.
        GLControl1.SwapBuffers()
    End Sub


#Region "Event handlers"

    ''' <summary>
    ''' Painting is left empty; frames come only from render, queued by the render loop.
    ''' </summary>
    Private Sub GLControl1_Paint(sender As Object, e As PaintEventArgs) Handles GLControl1.Paint
        ' do nothing
    End Sub

    ''' <summary>
    ''' Sets the viewport and projection once the control loads, and requests a first frame.
    ''' </summary>
    Private Sub GLControl1_Load(sender As Object, e As EventArgs) Handles GLControl1.Load
        GLControl1.MakeCurrent()
        openGLCtrl1_Resize(GLControl1, System.EventArgs.Empty)
        _renderEvent.Set()
    End Sub


    ''' <summary>
    ''' P switches between perspective and orthographic and rebuilds the projection. B toggles the
    ''' background and saves the setting. L toggles the labels. Each then requests a redraw.
    ''' </summary>
    Private Sub GLControl1_KeyDown(sender As Object, e As KeyEventArgs) Handles GLControl1.KeyDown
        If e.KeyCode = Keys.P Then
            GLControl1.MakeCurrent()
            _perpectiveProjection = Not _perpectiveProjection
            SetProjectionMatrix(_fieldOfView, Width, Height)
            _renderEvent.Set()
        ElseIf e.KeyCode = Keys.B Then
            GLControl1.MakeCurrent()
            My.Settings.DrawBackground = Not My.Settings.DrawBackground
            My.Settings.Save()
            _renderEvent.Set()
        ElseIf e.KeyCode = Keys.L Then
            EnableLabels = Not EnableLabels
            _renderEvent.Set()
        End If
    End Sub

    ''' <summary>
    ''' Starts a left drag. It records the mouse position and moves the accumulated angles into the
    ''' Start fields, zeroing the current ones, so MouseMove can overwrite the current angles with
    ''' the drag offset alone.
    ''' </summary>
    Private Sub GLControl1_MouseDown(sender As Object, e As MouseEventArgs) Handles GLControl1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            startX = e.X
            startY = e.Y

            _camPitchStart = _camPitch
            _camYawStart = _camYaw

            _camPitch = 0
            _camYaw = 0
            _renderEvent.Set()
        End If
    End Sub

    ''' <summary>
    ''' Ends the drag by folding the Start angles back into the current ones. The sum that render
    ''' uses does not change, so the view does not jump.
    ''' </summary>
    Private Sub GLControl1_MouseUp(sender As Object, e As MouseEventArgs) Handles GLControl1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            _camPitch += _camPitchStart
            _camYaw += _camYawStart

            _camPitchStart = 0
            _camYawStart = 0
        End If
    End Sub

    ''' <summary>
    ''' Dragging across the full client width or height turns 180°. With a width of 800, moving 200
    ''' px left gives posX 0.25 and _camPitch -45, which render adds to _camPitchStart.
    ''' </summary>
    Private Sub GLControl1_MouseMove(sender As Object, e As MouseEventArgs) Handles GLControl1.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim posX As Double = (startX - e.X) / GLControl1.ClientSize.Width
            Dim posY As Double = (startY - e.Y) / GLControl1.ClientSize.Height

            _camPitch = -posX * 180.0
            _camYaw = -posY * 180.0
            _renderEvent.Set()
        End If
    End Sub

    ''' <summary>
    ''' Clamps val into min..max.
    ''' </summary>
    Private Function Limit(val As Double, min As Double, max As Double) As Double
        Return Math.Min(Math.Max(val, min), max)
    End Function

    ''' <summary>
    ''' Perspective uses _fieldOfView and the width/height aspect ratio, with near 0.1 and far 100.
    ''' Orthographic shows a fixed 2 by 2 area whatever the aspect. The caller must make the context
    ''' current first.
    ''' </summary>
    Private Sub SetProjectionMatrix(fieldOfView As Double, width As Integer, height As Integer)
        Dim aspectRatio As Double = width / Convert.ToDouble(height)

        Dim projection As Matrix4
        If _perpectiveProjection Then
            projection = Matrix4.CreatePerspectiveFieldOfView(_fieldOfView, aspectRatio, 0.1F, 100.0F)
        Else
            projection = Matrix4.CreateOrthographic(2.0F, 2.0F, 0.1F, 100.0F)
        End If

        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadMatrix(projection)
    End Sub

    Private Sub GLControl1_MouseWheel(sender As Object, e As MouseEventArgs) Handles GLControl1.MouseWheel
        GLControl1.MakeCurrent()
        ' One wheel notch (delta 120) changes the field of view by 0.1 rad, about 5.7°; rolling
        ' forward narrows it, which zooms in. From 45° (0.785), one notch gives 0.685, and the
        ' result always stays within 5° to 90°.
        _fieldOfView = Limit(_fieldOfView - (e.Delta / 1200.0), MIN_FIELD_OF_VIEW, MAX_FIELD_OF_VIEW)
        SetProjectionMatrix(_fieldOfView, Width, Height)
        _renderEvent.Set()
    End Sub

    Private Sub openGLCtrl1_Resize(sender As Object, e As EventArgs) Handles GLControl1.Resize
        GLControl1.MakeCurrent()

        Dim c As GLControl = DirectCast(sender, GLControl)
        ' A height of 0 is forced to 1 so the aspect ratio never divides by zero.
        If c.ClientSize.Height = 0 Then
            c.ClientSize = New System.Drawing.Size(c.ClientSize.Width, 1)
        End If

        GL.Viewport(0, 0, c.ClientSize.Width, c.ClientSize.Height)
        SetProjectionMatrix(_fieldOfView, Width, Height)

        ' QFont must be told that the viewport changed so its text is laid out against the new
        ' size.
        QFont.InvalidateViewport()

        _renderEvent.Set()
    End Sub

    ''' <summary>
    ''' Sets the viewport from GLControl1's client size, with the height forced to at least 1, then
    ''' loads the identity projection and sets a yellow clear color.
    ''' </summary>
    Private Sub ResizeScene()
        GLControl1.MakeCurrent()
        Dim width As Integer = GLControl1.ClientSize.Width
        Dim height As Integer = GLControl1.ClientSize.Height

        If height = 0 Then
            GLControl1.ClientSize = New System.Drawing.Size(GLControl1.ClientSize.Width, 1)
            height = 1
        End If

        GL.Viewport(0, 0, width, height)

        Dim aspectRatio As Single = width / Convert.ToSingle(height)
        ' Create a perspective projection matrix.
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        Matrix4.CreatePerspectiveFieldOfView(_fieldOfView, aspectRatio, 1.0!, 64.0!)
        GL.ClearColor(1.0!, 1.0!, 0.0!, 0.0!)
    End Sub

#End Region

End Class
