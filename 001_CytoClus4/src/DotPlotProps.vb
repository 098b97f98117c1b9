' Holds user-adjustable dot-plot settings, each stored under its own key through the inherited
' indexer and tagged with a category, display name and default that property grids and
' System.Configuration settings read. Setters enforce ranges where the plot needs them. Dot size
' is rejected outside 1 to 30 and transparency is clamped to 1 to 100, while the gate values are
' stored as given. ApplySettingsToGraphPane lets the base class apply its settings first, then
' pushes dot size and fill style onto every curve of a ZedGraph pane.
Imports System.Drawing
Imports ZedGraph

Public Class DotPlotProps
    Inherits PlotProperties


    <System.ComponentModel.Category("Graph settings")>
    <System.ComponentModel.DisplayName("Dot size")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("2")>
    Public Property DotSize As Integer
        Get
            Return Me("DotSize")
        End Get
        Set(value As Integer)
            ' Both ends are inclusive, so 1 and 30 are accepted, while 0 or 31 throws before
            ' anything is stored and the old value stays in place.
            If value < 1 Or value > 30 Then
                Throw New Exception("The value must lie between 1 and 30.")
            End If
            Me("DotSize") = value
        End Set
    End Property

    <System.ComponentModel.Category("Graph settings")>
    <System.ComponentModel.DisplayName("Dot transparency")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("75")>
    Public Property DotTransp As Integer
        Get
            Return Me("DotTransp")
        End Get
        Set(value As Integer)
            ' Out-of-range values are clamped rather than rejected: 0 or -5 becomes 1, 150 becomes
            ' 100, and 75 is stored unchanged.
            If (value < 1) Then
                Me("DotTransp") = 1
                Return
            End If
            If (value > 100) Then
                Me("DotTransp") = 100
                Return
            End If
            Me("DotTransp") = value
        End Set
    End Property


    <System.ComponentModel.Category("Graph settings")>
    <System.ComponentModel.DisplayName("Filled dots")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("True")>
    Public Property SolidDots As Boolean
        Get
            Return Me("SolidDots")
        End Get
        Set(value As Boolean)
            Me("SolidDots") = value
        End Set
    End Property

    <System.ComponentModel.Category("Graph settings")>
    <System.ComponentModel.DisplayName("Show mean and std.dev.")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("True")>
    Public Property ShowMeanAndSigma As Boolean
        Get
            Return Me("ShowMeanAndSigma")
        End Get
        Set(value As Boolean)
            Me("ShowMeanAndSigma") = value
        End Set
    End Property

    <System.ComponentModel.Category("Graph settings")>
    <System.ComponentModel.DisplayName("Marker color")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("Fuchsia")>
    Public Property MarkerColor As Color
        Get
            ' When the key holds Nothing, returning Nothing from a Color-typed function yields an
            ' empty Color structure, so callers never receive a null here.
            Dim res = Me("MarkerColor")
            If res Is Nothing Then Return Nothing
            Return CType(res, Color)
        End Get
        Set(value As Color)
            Me("MarkerColor") = value
        End Set
    End Property

    <System.ComponentModel.Category("Graph settings")>
    <System.ComponentModel.DisplayName("Fixed dots color")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("Tomato")>
    Public Property FixedDotsColor As Color
        Get
            Dim res = Me("FixedDotsColor")
            If res Is Nothing Then Return Nothing
            Return CType(res, Color)
        End Get
        Set(value As Color)
            Me("FixedDotsColor") = value
        End Set
    End Property

    <System.ComponentModel.Category("Gate Drawing")>
    <System.ComponentModel.DisplayName("Gate Opacity")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("20")>
    Public Property GateAlpha As Integer
        Get
            Return Me("GateAlpha")
        End Get
        Set(value As Integer)
            Me("GateAlpha") = value
        End Set
    End Property

    <System.ComponentModel.Category("Gate Drawing")>
    <System.ComponentModel.DisplayName("Gate Linewidth")>
    <System.Configuration.UserScopedSetting()>
    <System.Configuration.DefaultSettingValue("2")>
    Public Property GateLinewidth As Single
        Get
            Return Me("GateLinewidth")
        End Get
        Set(value As Single)
            Me("GateLinewidth") = value
        End Set
    End Property

    ''' <summary>
    ''' The base settings go first, so the per-curve symbol changes below override them for size and
    ''' fill.
    ''' </summary>
    Public Overrides Sub ApplySettingsToGraphPane(ByVal graph As GraphPane)
        MyBase.ApplySettingsToGraphPane(graph)

        'Set dots solid
        For Each curve As LineItem In graph.CurveList
            ' The For Each casts each curve to LineItem, so the pane is expected to hold only
            ' LineItem curves; every symbol gets the same size.
            curve.Symbol.Size = DotSize
            ' Curves whose symbols are coloured by value keep that gradient fill; only the others
            ' switch between solid and hollow dots.
            If curve.Symbol.Fill.Type <> ZedGraph.FillType.GradientByColorValue Then
                If SolidDots Then
                    curve.Symbol.Fill.Type = ZedGraph.FillType.Solid
                Else
                    curve.Symbol.Fill.Type = ZedGraph.FillType.None
                End If
            End If
        Next
    End Sub
End Class
