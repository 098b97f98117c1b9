' Lets a free-form gate be dragged as a whole. StartMove snapshots the gate, and each ShiftGate
' rebuilds the live gate's points from that snapshot plus the offset. The offset is therefore the
' total since the drag began, and repeated calls don't compound. There are no vertex markers, so
' hit tests only check whether a location lies inside the gate.
Imports ZedGraph
Imports System.Drawing
Imports SolraVik.Data.Analysis
Imports System.Linq

Public Class GateMover_FreeForm
    Inherits GateMover

    Private ReadOnly _gate As FreeFormGate
    Private _startMoveGate As FreeFormGate
    Protected _startMoveMarker As Integer
    Private ReadOnly _originalGate As FreeFormGate

    Public Sub New(ByVal gt As FreeFormGate, ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis, ByVal graph As ZedGraphControl, color As Color, alpha As Integer)
        MyBase.New(graph, xAxis, yAxis, color, alpha)
        _gate = gt
        _originalGate = New FreeFormGate(gt)
    End Sub

    Public Overrides Function GetGate() As Gate
        Return _gate
    End Function

    Public Overrides Sub StartMove(ByVal marker As Integer)
        _startMoveGate = New FreeFormGate(_gate)
        _startMoveMarker = marker
    End Sub

    ''' <summary>
    ''' StartMove must run first. The offset is applied in screen pixels so the drag follows the
    ''' mouse at any zoom: with diffX 10 and diffY -4, every vertex moves 10 pixels right and 4 up
    ''' before being converted back to axis values.
    ''' </summary>
    Public Overrides Sub ShiftGate(ByVal diffX As Integer, ByVal diffY As Integer)
        ' Convert the startup point list to screen coordinates, shift the current point, and convert everything back
        Dim newPoints = _startMoveGate.GetOutline(_xAxis, _yAxis).Select(Function(p) _graph.GraphPane.GeneralTransform(p, CoordType.AxisXYScale)).ToList.
                                          Select(Function(p) New PointF(p.X + diffX, p.Y + diffY)).ToList.
                                          Select(Function(p) zgReverseTransform(_graph, p)).ToList
        _gate.SetNewPointList(newPoints)
    End Sub

    Public Overrides Function LocationInCurrentGate(ByVal loc As PointF) As Boolean
        Return _gate.ContainsPoint(loc)
    End Function

    Public Overrides Function LocationOnMarker(ByVal loc As PointF) As Integer
        ' No markers to put
        Return -1
    End Function

    Protected Overrides Function CreateMarkers(ByVal gate As IGate) As List(Of RectangleF)
        Return New List(Of RectangleF)
    End Function

    Public Overrides Function GetOriginalGate() As Gate
        Return _originalGate
    End Function

    Public Overrides Function GetCurrentGate() As Gate
        Return _gate
    End Function
End Class
