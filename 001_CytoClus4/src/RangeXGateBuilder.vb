' Builds a gate that limits only the x axis. The first point is the fixed anchor, and every later
' in-bounds location redraws a full-height band between the anchor and that location, replacing
' the previous band and its stored points. getGate reads the x values of the two stored points.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SolraVik.Data.Analysis
Imports ZedGraph

Public Class RangeXGateBuilder
    Inherits GateBuilder

    Public Sub New(ByVal selset As gateBasedSet, ByVal graph As ZedGraphControl)
        MyBase.New(selset, graph)
    End Sub

    Public Overrides Sub addPoint(ByVal loc As System.Drawing.Point, ByVal temporary As Boolean)
        If _previousPoint.X <> 0 OrElse _previousPoint.Y <> 0 Then
            If 0 < loc.X AndAlso loc.X < _myGraph.Width AndAlso 0 < loc.Y AndAlso loc.Y < _myGraph.Height Then
                ' Clear previous gate
                _path.Reset()
                _pathPoints.Clear()

                ' Drag direction does not matter: anchor x 300 and location x 120 give a band that
                ' starts at 120 and is 180 pixels wide.
                Dim recpos As Integer = Math.Min(_previousPoint.X, loc.X)
                Dim recwidth As Integer = Math.Abs(_previousPoint.X - loc.X)

                _path.AddRectangle(New Rectangle(recpos / _myGraph.Width * _bitmap.Width, 0, recwidth / _myGraph.Width * _bitmap.Width, _bitmap.Height))
                Dim g As Graphics = Graphics.FromImage(_bitmap)
                g.InterpolationMode = InterpolationMode.Bicubic
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.Clear(Drawing.Color.Transparent)
                g.DrawPath(New Pen(Brushes.Transparent, ctrlDotPlotViewPort.LayoutSettings.GateLinewidth), _path)
                ' The band is filled with the set's colour at GateAlpha opacity; Color.FromArgb
                ' throws if that alpha lies outside 0 to 255.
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
        ' Two stored points are needed, that is at least one in-bounds move after the anchor, or
        ' the indexing fails; the y axis is not used.
        Return New RangeGate(xAxis, Math.Min(_pathPoints(0).X, _pathPoints(1).X), Math.Max(_pathPoints(0).X, _pathPoints(1).X))
    End Function
End Class
