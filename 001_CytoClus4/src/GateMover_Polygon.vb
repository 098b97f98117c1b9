' Moves a polygon gate either whole or one vertex at a time. LocationOnMarker finds which vertex,
' if any, a location falls on, and StartMove snapshots the gate and records that index. ShiftGate
' then rebuilds the live gate from the snapshot plus the total pixel offset. Hit tests work in
' screen pixels, so the square markers keep a fixed size at every zoom level, and a copy taken at
' construction stays available as the original gate.
Imports SolraVik.Data.Analysis
Imports ZedGraph
Imports System.Drawing
Imports System.Linq

Public Class GateMover_Polygon
    Inherits GateMover

    ''' <summary>
    ''' A marker spans from 5 pixels left to 5 pixels right of its vertex, inclusive, so each hit
    ''' area is 11 pixels wide and 11 tall.
    ''' </summary>
    Public Const MARKER_HALF_WIDTH = 5
    Private ReadOnly _gate As PolygonGate
    Private _startMoveGate As PolygonGate
    ''' <summary>
    ''' Index of the dragged vertex, or a negative value (such as -1 from LocationOnMarker) to move
    ''' the whole gate.
    ''' </summary>
    Protected _startMoveMarker As Integer
    Private ReadOnly _originalGate As PolygonGate

    Public Sub New(ByVal gt As PolygonGate, ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis, ByVal graph As ZedGraphControl, color As Color, alpha As Integer)
        MyBase.New(graph, xAxis, yAxis, color, alpha)
        _gate = gt
        _originalGate = New PolygonGate(gt)

    End Sub

    Public Overrides Function GetGate() As Gate
        Return _gate
    End Function

    Public Overrides Sub StartMove(ByVal marker As Integer)
        _startMoveGate = New PolygonGate(_gate)
        _startMoveMarker = marker
    End Sub

    Public Overrides Sub ShiftGate(ByVal diffX As Integer, ByVal diffY As Integer)
        ' Convert the startup point list to screen coordinates, shift the current point, and convert everything back

        Dim newPoints = _startMoveGate.GetOutline(_xAxis, _yAxis).Select(Function(p) _graph.GraphPane.GeneralTransform(p, CoordType.AxisXYScale)).Select(Function(p, idx)
                                                                                                                                                                 ' With a marker selected, only that vertex moves:
                                                                                                                                                                 ' marker 2 with offset (4, -3) moves vertex 2 four
                                                                                                                                                                 ' pixels right and three up, while every other
                                                                                                                                                                 ' vertex keeps its snapshot position.
                                                                                                                                                                 If _startMoveMarker >= 0 AndAlso idx <> _startMoveMarker Then
                                                                                                                                                                     Return p
                                                                                                                                                                 Else
                                                                                                                                                                     Return New PointF(p.X + diffX, p.Y + diffY)
                                                                                                                                                                 End If
                                                                                                                                                               End Function).Select(Function(p) zgReverseTransform(_graph, p)).ToList

        _gate.SetNewPointList(newPoints)
    End Sub

    Public Overrides Function LocationInCurrentGate(ByVal loc As PointF) As Boolean
        Return _gate.ContainsPoint(loc)
    End Function

    Private Function PosOnMarker(ByVal pos As PointF, ByVal markerCenter As PointF) As Boolean
        Return markerCenter.X - MARKER_HALF_WIDTH <= pos.X AndAlso pos.X <= markerCenter.X + MARKER_HALF_WIDTH AndAlso
                  markerCenter.Y - MARKER_HALF_WIDTH <= pos.Y AndAlso pos.Y <= markerCenter.Y + MARKER_HALF_WIDTH
    End Function

    ''' <summary>
    ''' Takes a location in axis coordinates and returns the first vertex whose marker contains it,
    ''' so where markers overlap the lower index wins; -1 means no marker was hit.
    ''' </summary>
    Public Overrides Function LocationOnMarker(ByVal loc As PointF) As Integer
        ' Convert everything to screen coordinates, so markers have the same size for all zoom levels
        Dim screenLoc = _graph.GraphPane.GeneralTransform(loc, CoordType.AxisXYScale)

        ' Get list of point which are the markers, and transform them to screen coordinates
        Dim markers = _gate.GetOutline(_xAxis, _yAxis).Select(Function(p) _graph.GraphPane.GeneralTransform(p, CoordType.AxisXYScale)).ToList

        For ix = 0 To markers.Count - 1
            If PosOnMarker(screenLoc, markers(ix)) Then
                Return ix
            End If
        Next
        Return -1
    End Function

    Public Overrides Function GetOriginalGate() As Gate
        Return _originalGate
    End Function

    Public Overrides Function GetCurrentGate() As Gate
        Return _gate
    End Function
End Class
