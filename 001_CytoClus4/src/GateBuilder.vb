' Base for drawing a gate with the mouse on a ZedGraph control. Subclasses receive locations
' through addPoint, sketch the shape onto a transparent bitmap, and keep the chosen points in axis
' coordinates for getGate. draw copies that bitmap onto any Graphics it is given, and Dispose
' frees the bitmap and path.
Imports System.Drawing.Drawing2D
Imports ZedGraph
Imports SolraVik.Data.Analysis
Imports System.Drawing

Public MustInherit Class GateBuilder
    Implements IDisposable

    Protected _mySet As gateBasedSet
    Protected _myGraph As ZedGraphControl
    Protected _path As GraphicsPath = New GraphicsPath()
    Protected _pathPoints As New Generic.List(Of PointF)
    ''' <summary>
    ''' Control pixel of the anchor point; the subclasses read (0,0) as meaning that no point has
    ''' been placed yet.
    ''' </summary>
    Protected _previousPoint As PointF
    Protected _bitmap As Bitmap

    Public Sub New(ByVal selset As gateBasedSet, ByVal graph As ZedGraphControl)
        _mySet = selset
        _myGraph = graph

        ' The bitmap is sized once from the control, so draw stretches it if the control is later
        ' resized.
        _bitmap = New Bitmap(graph.Width, graph.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
    End Sub

    Public MustOverride Sub addPoint(ByVal loc As System.Drawing.Point, ByVal temporary As Boolean)

    Public MustOverride Function getGate(ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis) As Gate

    Public Sub draw(ByVal g As Graphics)
        If _bitmap IsNot Nothing Then
            g.InterpolationMode = InterpolationMode.NearestNeighbor
            g.CompositingQuality = CompositingQuality.AssumeLinear
            g.DrawImage(_bitmap, 0, 0, _myGraph.Width, _myGraph.Height)
        End If
    End Sub

    Private _disposed As Boolean

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not _disposed Then
            If disposing Then
                _bitmap.Dispose()
                _path.Dispose()
            End If
        End If
        _disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
