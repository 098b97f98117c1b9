' Builds a rectangular gate by dragging from an anchor point. Each later location inside the
' control replaces the outline, drawn in the set's contrasting colour, and the two stored corners.
' The corners are normalised first, so the stored pair is always the top-left and bottom-right
' screen corners, converted to axis values for getGate.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SolraVik.Data.Analysis
Imports ZedGraph

Public Class RectangleGateBuilder
    Inherits GateBuilder

    Public Sub New(ByVal selset As gateBasedSet, ByVal graph As ZedGraphControl)
        MyBase.New(selset, graph)
    End Sub

    Public Overrides Sub addPoint(ByVal loc As Point, ByVal temporary As Boolean)
        If _previousPoint.X <> 0 OrElse _previousPoint.Y <> 0 Then
            If 0 < loc.X AndAlso loc.X < _myGraph.Width AndAlso 0 < loc.Y AndAlso loc.Y < _myGraph.Height Then
                ' Clear previous gate
                _path.Reset()
                _pathPoints.Clear()

                ' Normalising allows any drag direction: anchor (200,80) and location (50,150)
                ' give a rectangle at (50,80) that is 150 wide and 70 high.
                Dim recposx As Integer = Math.Min(_previousPoint.X, loc.X)
                Dim recposy As Integer = Math.Min(_previousPoint.Y, loc.Y)
                Dim recwidth As Integer = Math.Abs(_previousPoint.X - loc.X)
                Dim recheight As Integer = Math.Abs(_previousPoint.Y - loc.Y)
                _path.AddRectangle(New Rectangle(recposx / _myGraph.Width * _bitmap.Width, recposy / _myGraph.Height * _bitmap.Height, recwidth / _myGraph.Width * _bitmap.Width, recheight / _myGraph.Height * _bitmap.Height))
                Dim mygraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(_bitmap)
                mygraphics.InterpolationMode = InterpolationMode.Bicubic
                mygraphics.SmoothingMode = SmoothingMode.AntiAlias
                mygraphics.Clear(Drawing.Color.Transparent)
                mygraphics.DrawPath(New System.Drawing.Pen(_mySet.contrastingColor, ctrlDotPlotViewPort.LayoutSettings.GateLinewidth), _path)
                mygraphics.Dispose()
                Dim x As Single
                Dim y As Single
                _myGraph.GraphPane.ReverseTransform(New PointF(recposx, recposy), x, y)
                _pathPoints.Add(New PointF(x, y))
                ' The second stored point is the bottom-right screen corner, so its y lies lower
                ' on screen than the first point's.
                _myGraph.GraphPane.ReverseTransform(New PointF(recposx + recwidth, recposy + recheight), x, y)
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
        ' The y values go in as point 1 then point 0, that is the bottom screen edge before the
        ' top; two stored points are required.
        Return New RectangleGate(xAxis, yAxis, _pathPoints(0).X, _pathPoints(1).X, _pathPoints(1).Y, _pathPoints(0).Y)
    End Function
End Class
