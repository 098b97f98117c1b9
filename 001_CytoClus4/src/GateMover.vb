' Lets the user drag a gate, or one of its outline markers, on a ZedGraph plot, and draws the gate
' while it moves. The shared Create picks a concrete mover by gate type, and the owning control
' then forwards mouse down, move and up events to it. A press on a marker or inside the gate
' starts a drag through StartMove. Each later move passes the pixel offset since the press to
' ShiftGate and repaints, and the release ends the drag. Draw paints the original gate's fill
' under the current gate's outline and markers, converting axis coordinates to pixels.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Drawing2D.Matrix
Imports ZedGraph
Imports SolraVik.Data.Analysis

Public MustInherit Class GateMover
    Implements IDisposable

    Private _disposed As Boolean
    Protected ReadOnly _graph As ZedGraphControlEx
    Protected ReadOnly _xAxis As SolraVik.Data.Analysis.Axis
    Protected ReadOnly _yAxis As SolraVik.Data.Analysis.Axis
    ''' <summary>
    ''' Drawing resources built from the constructor colour and released in Dispose; the pen wraps
    ''' _outlineBrush, so outline and markers share the same opaque colour.
    ''' </summary>
    Private ReadOnly _markerBrush As SolidBrush
    Private ReadOnly _outlineBrush As SolidBrush
    Private ReadOnly _fillBrush As SolidBrush
    Private ReadOnly _outlinePen As Pen


    Public MustOverride Sub StartMove(ByVal marker As Integer)
    Public MustOverride Function LocationInCurrentGate(ByVal loc As PointF) As Boolean
    Public MustOverride Function LocationOnMarker(ByVal loc As PointF) As Integer
    Public MustOverride Sub ShiftGate(ByVal diffX As Integer, ByVal diffY As Integer)
    Public MustOverride Function GetGate() As Gate
    Public MustOverride Function GetOriginalGate() As Gate
    Public MustOverride Function GetCurrentGate() As Gate

    ''' <summary>
    ''' Only the fill takes alpha as its alpha channel, which Color.FromArgb accepts from 0 to 255,
    ''' so the original gate shows as a shaded area behind the opaque outline.
    ''' </summary>
    Protected Sub New(ByVal graph As ZedGraphControl, ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis, ByVal color As Color, ByVal alpha As Integer)
        _graph = graph
        _xAxis = xAxis
        _yAxis = yAxis
        _markerBrush = New SolidBrush(color)
        _outlineBrush = New SolidBrush(color)
        _outlinePen = New Pen(_outlineBrush, 1)
        _fillBrush = New SolidBrush(Color.FromArgb(alpha, color))
    End Sub

    ''' <summary>
    ''' A range gate goes to the X mover when its Axis equals xAxis (by value, as HasAxis
    ''' compares); any other axis goes to the Y mover. Gate types with no mover throw
    ''' NotSupportedException.
    ''' </summary>
    Public Shared Function Create(ByVal gateDef As Gate, ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yaxis As SolraVik.Data.Analysis.Axis, ByVal graph As ZedGraphControl, ByVal color As Color, ByVal alpha As Integer) As GateMover
        ' Each mover gets a new gate constructed from gateDef rather than gateDef itself, and
        ' range movers are given only the one axis they span.
        Select Case gateDef.Type
            Case GateType.RangeGate
                Dim range As RangeGate = DirectCast(gateDef, RangeGate)
                If range.Axis = xAxis Then
                    Return New GateMover_RangeX(New RangeGate(range), xAxis, graph, color, alpha)
                Else
                    Return New GateMover_RangeY(New RangeGate(range), yaxis, graph, color, alpha)
                End If
            Case GateType.RectangleGate
                Return New GateMover_Rectangle(New RectangleGate(DirectCast(gateDef, RectangleGate)), xAxis, yaxis, graph, color, alpha)
            Case GateType.PolygonGate
                Return New GateMover_Polygon(New PolygonGate(DirectCast(gateDef, PolygonGate)), xAxis, yaxis, graph, color, alpha)
            Case GateType.FreeFormGate
                Return New GateMover_FreeForm(New FreeFormGate(DirectCast(gateDef, FreeFormGate)), xAxis, yaxis, graph, color, alpha)
            Case Else
                Throw New NotSupportedException(String.Format("Gate type'{0}' cannot be moved.", gateDef.Type))
        End Select
    End Function

    ''' <summary>
    ''' True from a press that hit a marker or the gate until the next mouse up; _startLocation
    ''' keeps the pixel where that press happened.
    ''' </summary>
    Private _moveActive As Boolean = False
    Private _startLocation As Point
    Public Function OnMouseDownEvent(sender As ZedGraphControl, e As MouseEventArgs) As Boolean
        Dim pMouse As Point = e.Location
        ' Hit tests run in axis-scale coordinates, but the raw pixel is what gets stored, because
        ' ShiftGate takes pixel offsets.
        Dim p As PointF = zgReverseTransform(_graph, pMouse)
        ' Marker hits are checked before the interior, so a press on a marker starts a marker
        ' drag; a negative index means no marker, and StartMove(-1) below starts a move of the
        ' whole gate.
        Dim i As Integer = LocationOnMarker(p)
        If i >= 0 Then
            _moveActive = True
            _startLocation = pMouse
            StartMove(i)
            Return True
        ElseIf LocationInCurrentGate(p) Then
            _moveActive = True
            _startLocation = pMouse
            StartMove(-1)
            Return True
        Else
            ' False means the press hit neither a marker nor the gate, so no drag was started.
            Return False
        End If
    End Function

    Private _done As Boolean = False
    Public Function OnMouseUpEvent(sender As ZedGraphControl, e As MouseEventArgs) As Boolean
        ' Returns True only when this release ended a drag; the shifted gate is left as it is, not
        ' reverted.
        If _moveActive Then
            _moveActive = False
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Marker takes priority over interior here as in OnMouseDownEvent, so the cursor matches what
    ''' a press at loc would start: diagonal resize over a marker, four-way move inside, hand
    ''' elsewhere.
    ''' </summary>
    Public Overridable Function SelectCursorForLocation(loc As PointF, moveActive As Boolean) As Cursor
        If LocationOnMarker(loc) >= 0 Then
            Return Cursors.SizeNWSE
        ElseIf LocationInCurrentGate(loc) Then
            Return Cursors.SizeAll
        Else
            Return Cursors.Hand
        End If
    End Function
    Public Function OnMouseMoveEvent(sender As ZedGraphControl, e As MouseEventArgs) As Boolean
        Dim pMouse As Point = e.Location
        Dim p As PointF = zgReverseTransform(_graph, pMouse)
        If _moveActive Then
            ' _startLocation is not updated while dragging, so the offset is cumulative from the
            ' press, not from the previous event: a press at (100,50) followed by moves to
            ' (112,45) and (115,45) gives ShiftGate(12,-5) then ShiftGate(15,-5).
            ShiftGate(pMouse.X - _startLocation.X, pMouse.Y - _startLocation.Y)
            ' Invalidate queues a repaint so Draw shows the shifted outline.
            _graph.Invalidate()
        End If
        ' The cursor is refreshed on every move, whether or not a drag is active.
        _graph.CustomCursor = SelectCursorForLocation(p, _moveActive)
        Return _moveActive
    End Function

    Public Sub Draw(grphcs As Graphics)
        grphcs.InterpolationMode = InterpolationMode.NearestNeighbor
        grphcs.CompositingQuality = CompositingQuality.AssumeLinear
        ' The fill comes from the original gate while outline and markers come from the current
        ' one, so during a drag the shaded starting area stays in place under the moving outline.
        DrawGateFill(grphcs, GetOriginalGate)
        DrawGateOutline(grphcs, GetCurrentGate)
        DrawGateMarkers(grphcs, GetCurrentGate)
    End Sub

    Private Sub DrawGateMarkers(grphcs As Graphics, gate As IGate)
        Dim allMarkers As List(Of RectangleF) = CreateMarkers(gate)
        ' The count check keeps FillRectangles from being called with an empty array when the
        ' outline has no points.
        If allMarkers.Count > 0 Then
            grphcs.FillRectangles(_markerBrush, allMarkers.ToArray)
        End If
    End Sub

    Protected Overridable Function CreateMarkers(gate As SolraVik.Data.Analysis.IGate) As List(Of RectangleF)
        Dim sizeVal As Integer = 5
        ' Each outline point becomes a 10 by 10 pixel square centred on it: a point at pixel
        ' (40,60) gives RectangleF(35,55,10,10).
        Return TransformPointListToScreen(gate.GetOutline(_xAxis, _yAxis)).Select(Function(p) New RectangleF(p.X - sizeVal, p.Y - sizeVal, 2 * sizeVal, 2 * sizeVal)).ToList
    End Function

    Private Sub DrawGateOutline(grphcs As Graphics, gate As IGate)
        Using path As GraphicsPath = CreateGraphicsPath(gate)
            grphcs.DrawPath(_outlinePen, path)
        End Using
    End Sub

    Private Function TransformPointToScreen(p As PointF) As PointF
        ' Infinite coordinates from open-ended gates are pinned to the control edges: on X,
        ' negative infinity goes to pixel 0 and positive infinity to Width - 1; on Y, which grows
        ' downward on screen, positive infinity goes to pixel 0 and negative infinity to
        ' Height - 1. For example, +infinity on X becomes pixel 399 on a 400 pixel wide control.
        If [Single].IsInfinity(p.X) OrElse [Single].IsInfinity(p.Y) Then
            Dim x As Single = 0
            If [Single].IsNegativeInfinity(p.X) Then
                x = 0
            ElseIf [Single].IsPositiveInfinity(p.X) Then
                x = _graph.Width - 1
            Else
                x = _graph.GraphPane.GeneralTransform(p, CoordType.AxisXYScale).X
            End If
            Dim y As Single = 0
            If [Single].IsNegativeInfinity(p.Y) Then
                y = _graph.Height - 1
            ElseIf [Single].IsPositiveInfinity(p.Y) Then
                y = 0
            Else
                y = _graph.GraphPane.GeneralTransform(p, CoordType.AxisXYScale).Y
            End If
            Return New PointF(x, y)
        Else
            Return _graph.GraphPane.GeneralTransform(p, CoordType.AxisXYScale)
        End If
    End Function

    Private Function TransformPointListToScreen(pl As List(Of PointF)) As List(Of PointF)
        Return (From p In pl Select TransformPointToScreen(p)).ToList
    End Function

    Private Function CreateGraphicsPath(gate As IGate) As GraphicsPath
        Dim transformedOutline As List(Of PointF) = TransformPointListToScreen(gate.GetOutline(_xAxis, _yAxis))
        Dim path As New GraphicsPath
        path.AddLines(transformedOutline.ToArray)
        ' CloseFigure joins the last outline point back to the first, so outlines need not repeat
        ' their starting point and both fill and outline get a closed shape.
        path.CloseFigure()
        Return path
    End Function

    Private Sub DrawGateFill(grphcs As Graphics, gate As IGate)
        Using path As GraphicsPath = CreateGraphicsPath(gate)
            grphcs.FillPath(_fillBrush, path)
        End Using
    End Sub


    Protected Function zgReverseTransform(graph As ZedGraphControl, p As PointF) As PointF
        Dim x As Double
        Dim y As Double
        ' ReverseTransform maps the pixel to axis-scale values through the pane of _graph; the
        ' Double results are narrowed to Single to fit PointF.
        _graph.GraphPane.ReverseTransform(p, x, y)
        Return New PointF(CSng(x), CSng(y))
    End Function

#Region " IDisposable implementation "
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The _disposed guard makes repeated calls harmless; the pen is released before the brush
        ' it was built on, and the drawing objects are released only when disposing is True.
        If Not _disposed Then
            If disposing Then
                _outlinePen.Dispose()
                _fillBrush.Dispose()
                _outlineBrush.Dispose()
                _markerBrush.Dispose()
            End If
        End If
        _disposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region

End Class
