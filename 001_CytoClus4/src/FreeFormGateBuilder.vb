' Collects points exactly as the polygon builder does, but turns the finished point list into a
' FreeFormGate on the same two axes.
Imports System.Drawing.Drawing2D
Imports SolraVik.Data.Analysis
Imports ZedGraph

Public Class FreeformGateBuilder
    Inherits PolygonGateBuilder

    Public Sub New(selset As gateBasedSet, graph As ZedGraphControl)
        MyBase.New(selset, graph)
    End Sub

    Public Overrides Function getGate(ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis) As Gate
        Return New FreeFormGate(xAxis, yAxis, _pathPoints)
    End Function
End Class
