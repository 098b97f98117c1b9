' Builds a gate that limits only the y axis, mirroring the x-range builder. The first point is the
' anchor, and each later location strictly inside the control replaces the stored points and
' redraws a full-width band between the two heights. getGate turns the y values of the two stored
' points into a range on the y axis.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SolraVik.Data.Analysis
Imports ZedGraph

Public Class RangeYGateBuilder
    Inherits GateBuilder

    Public Sub New(ByVal selset As gateBasedSet, ByVal graph As ZedGraphControl)
        MyBase.New(selset, graph)
    End Sub

    Public Overrides Sub addPoint(ByVal loc As System.Drawing.Point, ByVal temporary As Boolean)
        If _previousPoint.X <> 0 OrElse _previousPoint.Y <> 0 Then
            ' Negating the outside test keeps the same rule as the other builders: a location
            ' exactly on an edge, such as y equal to the control height, is ignored.
            If Not ((0 >= loc.X) OrElse (loc.X >= _myGraph.Width) OrElse (0 >= loc.Y) OrElse (loc.Y >= _myGraph.Height)) Then
                ' Clear previous gate
                _path.Reset()
                _pathPoints.Clear()

                Dim recpos As Integer = Math.Min(_previousPoint.Y, loc.Y)
                Dim recheight As Integer = Math.Abs(_previousPoint.Y - loc.Y)

                _path.AddRectangle(New Rectangle(0, recpos / _myGraph.Height * _bitmap.Height, _bitmap.Width, recheight / _myGraph.Height * _bitmap.Height))
                Dim g As Graphics = Graphics.FromImage(_bitmap)
                g.InterpolationMode = InterpolationMode.Bicubic
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.Clear(Drawing.Color.Transparent)
                g.DrawPath(New Pen(Brushes.Transparent, ctrlDotPlotViewPort.LayoutSettings.GateLinewidth), _path)
                g.FillPath(New System.Drawing.SolidBrush(Drawing.Color.FromArgb(ctrlDotPlotViewPort.LayoutSettings.GateAlpha, _mySet.colorOfSet)), _path)
                g.Dispose()
                Dim x As Single
                Dim y As Single
                _myGraph.GraphPane.ReverseTransform(_previousPoint, x, y)
                _pathPoints.Add(New PointF(x, y))
                _myGraph.GraphPane.ReverseTransform(loc, x, y)
                _pathPoints.Add(New PointF(x, y))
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


    Public Overrides Function getGate(ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis) As Gate
        ' Minimum and maximum are taken after conversion to axis values, so the range is ordered
        ' whichever way the user dragged; two stored points are required.
        Return New RangeGate(yAxis, Math.Min(_pathPoints(0).Y, _pathPoints(1).Y), Math.Max(_pathPoints(0).Y, _pathPoints(1).Y))
    End Function
End Class
