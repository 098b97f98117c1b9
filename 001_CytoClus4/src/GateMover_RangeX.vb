Imports SolraVik.Data.Analysis
Imports System.Drawing

Public MustInherit Class GateMover_Range
    Inherits GateMover

    Protected ReadOnly _gate As RangeGate
    Protected _startMoveGate As RangeGate
    Protected _startMoveMarker As Integer
    Protected ReadOnly _originalGate As RangeGate

    Public Sub New(gt As RangeGate, xAx As Axis, yAx As Axis, graph As ZedGraph.ZedGraphControl, color As Color, alpha As Integer)
        MyBase.New(graph, xAx, yAx, color, alpha)
        ' The gate passed in is kept, not copied, so every drag edits the caller's gate object.
        _gate = gt
        ' Copy taken once, so GetOriginalGate keeps the state from before any drag while _gate is
        ' edited in place.
        _originalGate = New RangeGate(gt)
    End Sub

    Public Overrides Sub StartMove(marker As Integer)
        ' Snapshot taken at drag start; ShiftGate always works from it, so ShiftGate needs
        ' StartMove first, and its diffs are the total pointer travel since StartMove, not
        ' per-event steps.
        Me._startMoveGate = New RangeGate(Me._gate)
        ' -1 moves the whole range, 0 only Min, 1 only Max.
        Me._startMoveMarker = marker
    End Sub
    Public Overrides Function GetGate() As Gate
        Return Me._gate
    End Function
    Public Overrides Function GetOriginalGate() As Gate
        Return Me._originalGate
    End Function
    Public Overrides Function GetCurrentGate() As Gate
        Return Me._gate
    End Function
End Class

Public Class GateMover_RangeX
    Inherits GateMover_Range

    Public Const MARKER_HALF_WIDTH As Integer = 5

    Public Sub New(gt As RangeGate, xAxis As Axis, graph As ZedGraph.ZedGraphControl, color As Color, alpha As Integer)
        MyBase.New(gt, xAxis, Nothing, graph, color, alpha)
    End Sub

    Public Overrides Function LocationInCurrentGate(loc As PointF) As Boolean
        ' is the location inside the current gate?
        Return Me._gate.Min <= loc.X AndAlso loc.X <= Me._gate.Max
    End Function

    Public Overrides Function LocationOnMarker(loc As PointF) As Integer
        ' If the location is on a marker of the current gate, then this
        ' functions returns the marker index.
        '
        ' Returns 0 for X.Min, 1 for X.Max
        '
        ' If not on a marker, then it returns -1
        Dim posPxl As PointF = Me._graph.GraphPane.GeneralTransform(loc, ZedGraph.CoordType.AxisXYScale)
        Dim minXval As PointF = New PointF(CSng(Me._gate.Min), 0)
        Dim maxXval As PointF = New PointF(CSng(Me._gate.Max), 0)
        Dim minXPxl As PointF = Me._graph.GraphPane.GeneralTransform(minXval, ZedGraph.CoordType.AxisXYScale)
        Dim maxXPxl As PointF = Me._graph.GraphPane.GeneralTransform(maxXval, ZedGraph.CoordType.AxisXYScale)
        ' Min is tested first, so when both edges lie within 10 pixels of each other the Min
        ' marker wins. The window is open: exactly 5 pixels off misses.
        If (minXPxl.X - MARKER_HALF_WIDTH < posPxl.X) AndAlso (posPxl.X < minXPxl.X + MARKER_HALF_WIDTH) Then
            Return 0
        End If
        If (maxXPxl.X - MARKER_HALF_WIDTH < posPxl.X) AndAlso (posPxl.X < maxXPxl.X + MARKER_HALF_WIDTH) Then
            Return 1
        End If

        Return -1
    End Function

    Public Overrides Function SelectCursorForLocation(loc As PointF, moveActive As Boolean) As Cursor
        ' Markers are checked before the inside test because edges also count as inside, and they
        ' must get the resize cursor.
        If Me.LocationOnMarker(loc) >= 0 Then
            Return Cursors.SizeWE
        End If
        If Me.LocationInCurrentGate(loc) Then
            Return Cursors.SizeAll
        End If

        Return Cursors.Hand
    End Function

    Public Overrides Sub ShiftGate(diffX As Integer, diffY As Integer)
        ' diffY is ignored in this implementation. It is present only for compatibility
        ' with the base class.

        Dim posPxlMin As PointF
        Dim posValMin As PointF
        Dim posPxlMax As PointF
        Dim XNew As Double
        Dim YNew As Double
        ' The shift is done in pixels and converted back, so the edge follows the pointer on any
        ' axis scale. For example, Min at pixel 120 with diffX 15 becomes the data value at pixel
        ' 135.
        If (Me._startMoveMarker < 0) OrElse (Me._startMoveMarker = 0) Then
            posValMin = New PointF(Me._startMoveGate.Min, 0)
            posPxlMin = Me._graph.GraphPane.GeneralTransform(posValMin, ZedGraph.CoordType.AxisXYScale)
            posPxlMin = New PointF(posPxlMin.X + diffX, posPxlMin.Y)
            Me._graph.GraphPane.ReverseTransform(posPxlMin, XNew, YNew)
            Me._gate.Min = CSng(XNew)
        End If
        ' With marker -1 both blocks run, so Min and Max move by the same pixel distance.
        If (Me._startMoveMarker < 0) OrElse (Me._startMoveMarker = 1) Then
            posValMin = New PointF(Me._startMoveGate.Max, 0)
            posPxlMax = Me._graph.GraphPane.GeneralTransform(posValMin, ZedGraph.CoordType.AxisXYScale)
            posPxlMax = New PointF(posPxlMax.X + diffX, posPxlMax.Y)
            Me._graph.GraphPane.ReverseTransform(posPxlMax, XNew, YNew)
            Me._gate.Max = CSng(XNew)
        End If
    End Sub

End Class

Public Class GateMover_RangeY
    Inherits GateMover_Range

    Public Const MARKER_HALF_WIDTH As Integer = 5

    Public Sub New(gt As RangeGate, yAxis As Axis, graph As ZedGraph.ZedGraphControl, color As Color, alpha As Integer)
        MyBase.New(gt, Nothing, yAxis, graph, color, alpha)
    End Sub

    Public Overrides Function LocationInCurrentGate(loc As PointF) As Boolean
        ' is the location inside the current gate?
        Return Me._gate.Min <= loc.Y AndAlso loc.Y <= Me._gate.Max
    End Function

    Public Overrides Function LocationOnMarker(loc As PointF) As Integer
        ' If the location is on a marker of the current gate, then this
        ' functions returns the marker index.
        '
        ' Returns 0 for Y.Min, 1 for Y.Max
        '
        ' If not on a marker, then it returns -1
        Dim posPxl As PointF = Me._graph.GraphPane.GeneralTransform(loc, ZedGraph.CoordType.AxisXYScale)
        Dim minYval As PointF = New PointF(0, CSng(Me._gate.Min))
        Dim maxYval As PointF = New PointF(0, CSng(Me._gate.Max))
        Dim minYPxl As PointF = Me._graph.GraphPane.GeneralTransform(minYval, ZedGraph.CoordType.AxisXYScale)
        Dim maxYPxl As PointF = Me._graph.GraphPane.GeneralTransform(maxYval, ZedGraph.CoordType.AxisXYScale)
        If (minYPxl.Y - MARKER_HALF_WIDTH < posPxl.Y) AndAlso (posPxl.Y < minYPxl.Y + MARKER_HALF_WIDTH) Then
            Return 0
        End If
        If (maxYPxl.Y - MARKER_HALF_WIDTH < posPxl.Y) AndAlso (posPxl.Y < maxYPxl.Y + MARKER_HALF_WIDTH) Then
            Return 1
        End If

        Return -1
    End Function

    Public Overrides Function SelectCursorForLocation(loc As PointF, moveActive As Boolean) As Cursor
        ' For an YRangeGate selects the correct cursor for location 'loc'.
        ' Only when the Gate has a marker adjacent to the mouse position,
        '  the cursor is changed to a SizeNS cursors.
        If Me.LocationOnMarker(loc) >= 0 Then
            Return Cursors.SizeNS
        End If
        If Me.LocationInCurrentGate(loc) Then
            Return Cursors.SizeAll
        End If

        Return Cursors.Hand
    End Function


    Public Overrides Sub ShiftGate(diffX As Integer, diffY As Integer)
        ' diffX is ignored in this implementation. It is present only for compatibility
        ' with the base class.
        Dim posPxlMin As PointF
        Dim posValMin As PointF
        Dim posPxlMax As PointF
        Dim XNew As Double
        Dim YNew As Double

        ' The X of 0 has no effect on the Y pixel.
        If (Me._startMoveMarker < 0) OrElse (Me._startMoveMarker = 0) Then
            posValMin = New PointF(0, Me._startMoveGate.Min)
            posPxlMin = Me._graph.GraphPane.GeneralTransform(posValMin, ZedGraph.CoordType.AxisXYScale)
            posPxlMin = New PointF(posPxlMin.X, posPxlMin.Y + diffY)

            ' The second out argument of ReverseTransform receives the Y value, so XNew holds the
            ' new Y here.
            Me._graph.GraphPane.ReverseTransform(posPxlMin, YNew, XNew)
            Me._gate.Min = CSng(XNew)
        End If
        If (Me._startMoveMarker < 0) OrElse (Me._startMoveMarker = 1) Then
            posValMin = New PointF(0, Me._startMoveGate.Max)
            posPxlMax = Me._graph.GraphPane.GeneralTransform(posValMin, ZedGraph.CoordType.AxisXYScale)
            posPxlMax = New PointF(posPxlMax.X, posPxlMax.Y + diffY)
            Me._graph.GraphPane.ReverseTransform(posPxlMax, YNew, XNew)
            Me._gate.Max = CSng(XNew)

        End If
    End Sub
End Class


Public Class GateMover_Rectangle
    Inherits GateMover

    Public Const MARKER_HALF_WIDTH As Integer = 5

#Region "Members and constructors"

    Private ReadOnly _gate As RectangleGate
    Private _startMoveGate As RectangleGate
    Protected _startMoveMarker As Integer
    Private ReadOnly _originalGate As RectangleGate

    Public Sub New(gt As RectangleGate, xAxis As Axis, yAxis As Axis, graph As ZedGraph.ZedGraphControl, color As Color, alpha As Integer)
        MyBase.New(graph, xAxis, yAxis, color, alpha)
        Me._gate = gt
        Me._originalGate = New RectangleGate(Me._gate)
    End Sub

#End Region  ' Members and constructors

#Region "Exposing properties methods "

    Public Overrides Function GetGate() As Gate
        Return Me._gate
    End Function

#End Region '"Exposing properties methods "

#Region "implementing the IGateMover interface"
    ''' <summary>
    ''' Saves the gate at drag start; ShiftGate rebuilds from this copy on every call, so it also
    ''' needs diffs measured from drag start.
    ''' </summary>
    Public Overrides Sub StartMove(marker As Integer)
        ' Call this function before calling ShiftGate.
        ' It saves the current gate, to be able to reset the gate to it's original
        ' shape before applying shift and/or resize
        Me._startMoveGate = New RectangleGate(Me._gate)
        Me._startMoveMarker = marker
    End Sub

    Public Overrides Function LocationInCurrentGate(loc As PointF) As Boolean
        ' is the location inside the current gate?
        Return Me._gate.Rectangle.Contains(loc)
    End Function

    Private Function PosOnMarker(pos As PointF, markerCenter As PointF) As Boolean
        ' Inclusive bounds: a hit square 11 pixels wide around the corner.
        Return ((markerCenter.X - MARKER_HALF_WIDTH <= pos.X) AndAlso _
                (pos.X <= markerCenter.X + MARKER_HALF_WIDTH) AndAlso _
                (markerCenter.Y - MARKER_HALF_WIDTH <= pos.Y) AndAlso _
                (pos.Y <= markerCenter.Y + MARKER_HALF_WIDTH))
    End Function

    Public Overrides Function LocationOnMarker(loc As PointF) As Integer
        ' If the location is on a marker of the current gate, then this
        ' functions returns the marker index.
        '
        ' If not on a marker, then it returns -1
        Dim posPxl As PointF = Me._graph.GraphPane.GeneralTransform(loc, ZedGraph.CoordType.AxisXYScale)

        ' Corners are compared in pixels so the hit area keeps its size at any zoom; the first
        ' matching outline point wins and its index is the marker.
        Dim pxls As List(Of PointF) = Me._gate.GetOutline(Me._xAxis, Me._yAxis).Select(Function(p) Me._graph.GraphPane.GeneralTransform(p, ZedGraph.CoordType.AxisXYScale)).ToList()
        For i As Integer = 0 To pxls.Count - 1
            If Me.PosOnMarker(posPxl, pxls(i)) Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Overrides Function GetOriginalGate() As Gate
        Return Me._originalGate
    End Function

    Public Overrides Function GetCurrentGate() As Gate
        Return Me._gate
    End Function

    Public Overrides Sub ShiftGate(diffX As Integer, diffY As Integer)
        Dim points As List(Of PointF)
        ' Every outline point moves by the same pixel offset, keeping the size in pixels.
        If Me._startMoveMarker < 0 Then   'This means that we have to move the Gate as a whole, so not adjust its size
            points = Me._startMoveGate.GetOutline(Me._xAxis, Me._yAxis). _
                        Select(Function(p) Me._graph.GraphPane.GeneralTransform(p, ZedGraph.CoordType.AxisXYScale)). _
                        Select(Function(p) New PointF(p.X + diffX, p.Y + diffY)). _
                        Select(Function(p) zgReverseTransform(Me._graph, p)). _
                        ToList
            'We have to assign a new rectangle to _gate.Rectangle
            Me._gate.Rectangle = New System.Drawing.RectangleF(CSng(points(0).X), CSng(points(0).Y), CSng(points(2).X - points(0).X), CSng(points(2).Y - points(0).Y))
        Else
            ' Only points 0 and 2 are read afterwards. Marker 0 or 2 drags that corner. Marker 1
            ' takes X from point 0 and Y from point 2; marker 3 takes Y from point 0 and X from
            ' point 2. For example, marker 1 with diff (4, -3) moves point 0 right by 4 pixels and
            ' point 2 up by 3.
            points = Me._startMoveGate.GetOutline(Me._xAxis, Me._yAxis). _
                     Select(Function(p) Me._graph.GraphPane.GeneralTransform(p, ZedGraph.CoordType.AxisXYScale)). _
                     Select(Function(p, idx) If((Me._startMoveMarker = 0 OrElse Me._startMoveMarker = 2), If(idx = Me._startMoveMarker, New PointF(p.X + diffX, p.Y + diffY), p), _
                            If((Me._startMoveMarker = 1), If(idx = 0, New PointF(p.X + diffX, p.Y), If(idx = 2, New PointF(p.X, p.Y + diffY), p)), _
                               If((Me._startMoveMarker = 3), If((idx = 0), New PointF(p.X, p.Y + diffY), If((idx = 2), New PointF(p.X + diffX, p.Y), p)), New PointF())))). _
                     Select(Function(p) zgReverseTransform(Me._graph, p)). _
                     ToList()

            'We have to assign a new rectangle to _gate.Rectangle
            Me._gate.Rectangle = New System.Drawing.RectangleF(CSng(points(0).X), CSng(points(0).Y), CSng(points(2).X - points(0).X), CSng(points(2).Y - points(0).Y))
        End If

    End Sub

#End Region '"implementing the IGateMover interface"


End Class
