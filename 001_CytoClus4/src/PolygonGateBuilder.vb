' Builds a polygon gate point by point. The first addPoint call only stores the anchor. Later
' calls inside the control either draw a rubber-band segment to the cursor (temporary) or commit a
' vertex, and each redraws the whole outline onto the shared bitmap. Committed vertices are kept
' in axis coordinates, isCloseToFirstPoint tells the caller when a location is near enough to
' close the shape, and getGate turns the vertices into a PolygonGate.
Imports ZedGraph
Imports SolraVik.Data.Analysis
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class PolygonGateBuilder
    Inherits GateBuilder

    Public Sub New(ByVal selset As gateBasedSet, ByVal graph As ZedGraphControl)
        MyBase.New(selset, graph)
    End Sub

    Public Overrides Sub addPoint(ByVal loc As System.Drawing.Point, ByVal temporary As Boolean)
        If _previousPoint.X <> 0 OrElse _previousPoint.Y <> 0 Then
            ' Locations on or beyond the control's edges are ignored, so dragging outside the
            ' control neither draws nor records a vertex.
            If 0 < loc.X AndAlso loc.X < _myGraph.Width AndAlso 0 < loc.Y AndAlso loc.Y < _myGraph.Height Then
                Dim mygraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(_bitmap)
                mygraphics.InterpolationMode = InterpolationMode.Bicubic
                mygraphics.SmoothingMode = SmoothingMode.AntiAlias
                If temporary Then
                    ' The segment goes onto a clone so the committed path stays unchanged;
                    ' clearing the bitmap first makes each new rubber band replace the previous
                    ' one.
                    Dim Graphicspathtemp As GraphicsPath = DirectCast(_path.Clone, GraphicsPath)
                    ' Control pixels are scaled to bitmap pixels. They match while the control
                    ' keeps its original size, but if it has grown from 400 to 800 pixels wide, x
                    ' 300 lands at 150.
                    Graphicspathtemp.AddLine(CInt(Math.Floor(_previousPoint.X / _myGraph.Width * _bitmap.Width)),
                                             CInt(Math.Floor(_previousPoint.Y / _myGraph.Height * _bitmap.Height)), CInt(Math.Floor(loc.X / _myGraph.Width * _bitmap.Width)), CInt(Math.Floor(loc.Y / _myGraph.Height * _bitmap.Height)))
                    mygraphics.Clear(Drawing.Color.Transparent)
                    Using gatePen As New System.Drawing.Pen(_mySet.contrastingColor, ctrlDotPlotViewPort.LayoutSettings.GateLinewidth)
                        mygraphics.DrawPath(gatePen, Graphicspathtemp)
                    End Using
                    Graphicspathtemp.Dispose()
                Else
                    _path.AddLine(CInt(Math.Floor(_previousPoint.X / _myGraph.Width * _bitmap.Width)),
                                  CInt(Math.Floor(_previousPoint.Y / _myGraph.Height * _bitmap.Height)), CInt(Math.Floor(loc.X / _myGraph.Width * _bitmap.Width)), CInt(Math.Floor(loc.Y / _myGraph.Height * _bitmap.Height)))

                    mygraphics.Clear(Drawing.Color.Transparent)
                    Using gatePen As New System.Drawing.Pen(_mySet.contrastingColor, ctrlDotPlotViewPort.LayoutSettings.GateLinewidth)
                        mygraphics.DrawPath(gatePen, _path)
                    End Using
                    Dim x As Single
                    Dim y As Single
                    _myGraph.GraphPane.ReverseTransform(CType(loc, PointF), x, y)
                    _pathPoints.Add(New PointF(x, y))
                    ' Only committed vertices move the anchor, so the next segment starts from
                    ' here.
                    _previousPoint = loc
                End If
                mygraphics.Dispose()
                _myGraph.Invalidate()
            End If
        Else
            _previousPoint = loc
            Dim x As Single
            Dim y As Single
            _myGraph.GraphPane.ReverseTransform(_previousPoint, x, y)
            _pathPoints.Add(New PointF(x, y))
        End If
    End Sub


    Public Function isCloseToFirstPoint(ByVal loc As PointF) As Boolean
        ' At least three vertices are needed. loc is in screen pixels, and both axis differences
        ' must be under 8, so (107,43) is close to a first point at (100,50) but (108,50) is not.
        If _pathPoints.Count <= 2 Then Return False
        ' Check if the first point is not too far away from us, by converting to screen coordinates
        Dim firstPoint = _myGraph.GraphPane.GeneralTransform(_pathPoints(0), CoordType.AxisXYScale)
        If Math.Abs(loc.X - firstPoint.X) < 8 AndAlso Math.Abs(loc.Y - firstPoint.Y) < 8 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function getGate(ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis) As Gate
        Return New PolygonGate(xAxis, yAxis, _pathPoints)
    End Function
End Class
