Imports System.Drawing
Imports SolraVik.Data.ParticleHandling

Namespace Data.Analysis

    Public Enum GateType
        RangeGate
        RectangleGate
        PolygonGate
        FreeFormGate
    End Enum

    Public Interface IGate
        ReadOnly Property Type As GateType
        ''' <summary>True when the gate can be shown on a plot with these axes.</summary>
        Function HasAxis(xAxis As Axis, yAxis As Axis) As Boolean
        ''' <summary>The outline in the values of a plot with these axes (open ends infinite).</summary>
        Function GetOutline(xAxis As Axis, yAxis As Axis) As List(Of PointF)
    End Interface

    ''' <summary>A region on one or two axes; a particle is inside when its axis values are.</summary>
    <Serializable>
    Public MustInherit Class Gate
        Implements IGate

        Public MustOverride ReadOnly Property Type As GateType Implements IGate.Type
        Public MustOverride Function HasAxis(xAxis As Axis, yAxis As Axis) As Boolean Implements IGate.HasAxis
        Public MustOverride Function GetOutline(xAxis As Axis, yAxis As Axis) As List(Of PointF) Implements IGate.GetOutline
        Public MustOverride Function TestSingleParticle(p As Particle) As Boolean
    End Class

    <Serializable>
    Public MustInherit Class Gate1D
        Inherits Gate

        Public Property Axis As Axis

        Public Overrides Function HasAxis(xAxis As Axis, yAxis As Axis) As Boolean
            Return Axis = xAxis OrElse Axis = yAxis
        End Function
    End Class

    ''' <summary>A gate on an ordered pair of axes: it shows only on plots with this x and y.</summary>
    <Serializable>
    Public MustInherit Class Gate2D
        Inherits Gate

        Public Property XAxis As Axis
        Public Property YAxis As Axis

        Public Overrides Function HasAxis(xAxis As Axis, yAxis As Axis) As Boolean
            Return Me.XAxis = xAxis AndAlso Me.YAxis = yAxis
        End Function

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Return ContainsPoint(New PointF(XAxis.GetValue(p), YAxis.GetValue(p)))
        End Function

        Public MustOverride Function ContainsPoint(pt As PointF) As Boolean
    End Class

    ''' <summary>Min &lt;= value &lt;= Max on one axis.</summary>
    <Serializable>
    Public Class RangeGate
        Inherits Gate1D

        Public Property Min As Single
        Public Property Max As Single

        Public Sub New(axis As Axis, min As Double, max As Double)
            Me.Axis = axis
            Me.Min = CSng(min)
            Me.Max = CSng(max)
        End Sub

        Public Sub New(other As RangeGate)
            Me.New(other.Axis, other.Min, other.Max)
        End Sub

        Public Overrides ReadOnly Property Type As GateType
            Get
                Return GateType.RangeGate
            End Get
        End Property

        Public Overrides Function TestSingleParticle(p As Particle) As Boolean
            Dim v = Axis.GetValue(p)
            Return Min <= v AndAlso v <= Max
        End Function

        ''' <summary>A band across the plot: vertical when the gate is on the x axis, else horizontal.</summary>
        Public Overrides Function GetOutline(xAxis As Axis, yAxis As Axis) As List(Of PointF)
            Dim inf = Single.PositiveInfinity
            If Axis = xAxis Then
                Return New List(Of PointF) From {New PointF(Min, -inf), New PointF(Min, inf), New PointF(Max, inf), New PointF(Max, -inf)}
            End If
            Return New List(Of PointF) From {New PointF(-inf, Min), New PointF(-inf, Max), New PointF(inf, Max), New PointF(inf, Min)}
        End Function
    End Class

    <Serializable>
    Public Class RectangleGate
        Inherits Gate2D

        Public Property Rectangle As RectangleF

        Public Sub New(xAxis As Axis, yAxis As Axis, minX As Double, maxX As Double, minY As Double, maxY As Double)
            Me.XAxis = xAxis
            Me.YAxis = yAxis
            Rectangle = RectangleF.FromLTRB(CSng(Math.Min(minX, maxX)), CSng(Math.Min(minY, maxY)), CSng(Math.Max(minX, maxX)), CSng(Math.Max(minY, maxY)))
        End Sub

        Public Sub New(other As RectangleGate)
            XAxis = other.XAxis
            YAxis = other.YAxis
            Rectangle = other.Rectangle
        End Sub

        Public Overrides ReadOnly Property Type As GateType
            Get
                Return GateType.RectangleGate
            End Get
        End Property

        ''' <summary>Edges count as inside.</summary>
        Public Overrides Function ContainsPoint(pt As PointF) As Boolean
            Dim r = Rectangle
            Return r.Left <= pt.X AndAlso pt.X <= r.Right AndAlso r.Top <= pt.Y AndAlso pt.Y <= r.Bottom
        End Function

        ''' <summary>Corners (minX,minY), (minX,maxY), (maxX,maxY), (maxX,minY).</summary>
        Public Overrides Function GetOutline(xAxis As Axis, yAxis As Axis) As List(Of PointF)
            Dim r = Rectangle
            Return New List(Of PointF) From {New PointF(r.Left, r.Top), New PointF(r.Left, r.Bottom), New PointF(r.Right, r.Bottom), New PointF(r.Right, r.Top)}
        End Function
    End Class

    <Serializable>
    Public Class PolygonGate
        Inherits Gate2D

        Private _points As List(Of PointF)

        Public Sub New(xAxis As Axis, yAxis As Axis, points As List(Of PointF))
            Me.XAxis = xAxis
            Me.YAxis = yAxis
            SetNewPointList(points)
        End Sub

        Public Sub New(other As PolygonGate)
            Me.New(other.XAxis, other.YAxis, other._points)
        End Sub

        Public Overrides ReadOnly Property Type As GateType
            Get
                Return GateType.PolygonGate
            End Get
        End Property

        Public Sub SetNewPointList(points As List(Of PointF))
            _points = New List(Of PointF)(points)
        End Sub

        Public Overrides Function GetOutline(xAxis As Axis, yAxis As Axis) As List(Of PointF)
            Return New List(Of PointF)(_points)
        End Function

        ''' <summary>Even-odd rule: a point is inside when a ray from it crosses the outline an odd number of times.</summary>
        Public Overrides Function ContainsPoint(pt As PointF) As Boolean
            Dim inside = False
            Dim j = _points.Count - 1
            For i = 0 To _points.Count - 1
                Dim a = _points(i), b = _points(j)
                If (a.Y > pt.Y) <> (b.Y > pt.Y) AndAlso pt.X < (b.X - a.X) * (pt.Y - a.Y) / (b.Y - a.Y) + a.X Then inside = Not inside
                j = i
            Next
            Return inside
        End Function
    End Class

    ''' <summary>A polygon drawn by hand, point by point along the mouse path.</summary>
    <Serializable>
    Public Class FreeFormGate
        Inherits PolygonGate

        Public Sub New(xAxis As Axis, yAxis As Axis, points As List(Of PointF))
            MyBase.New(xAxis, yAxis, points)
        End Sub

        Public Sub New(other As FreeFormGate)
            MyBase.New(other)
        End Sub

        Public Overrides ReadOnly Property Type As GateType
            Get
                Return GateType.FreeFormGate
            End Get
        End Property
    End Class
End Namespace
