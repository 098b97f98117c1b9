' Holds user-scoped settings for histogram plots, each kept under its property name in the indexed
' store inherited from PlotProperties, with defaults taken from the DefaultSettingValue attributes
' and with grouping and labels for a property grid from Category and DisplayName.
' ApplySettingsToGraphPane applies the base settings and then sets the dot size and fill style on
' every curve of a ZedGraph pane.
Imports SolraVik.Data.Analysis.Gating
Imports SolraVik.Data
Imports ZedGraph
Imports System.ComponentModel
Imports System.Configuration
Imports System.Windows.Media

''' <summary>
''' Class representing all graphic properties of a HistogramControl object.
''' </summary>
Public Class HistogramGraphProps
    Inherits PlotProperties


#Region "Line and points"

    <Category("Graph settings"), DisplayName("Dot size")> <UserScopedSetting(), DefaultSettingValue("2")>
    Public Property DotSize() As Integer
        Get
            Return CInt(Me("DotSize"))
        End Get
        Set(value As Integer)
            ' Values outside 1 to 30 are rejected with an exception rather than clamped as
            ' DotTransp does, so the stored size keeps its previous value.
            If value < 1 Or value > 30 Then
                Throw New Exception("The value must lie between 1 and 30.")
            End If
            Me("DotSize") = value
        End Set
    End Property
    <Category("Graph settings"), DisplayName("Dot transparency")> <UserScopedSetting(), DefaultSettingValue("75")>
    Public Property DotTransp() As Integer
        Get
            Return CInt(Me("DotTransp"))
        End Get
        Set(value As Integer)
            ' Out-of-range values are clamped instead of rejected: 0 is stored as 1 and 150 as
            ' 100.
            If value < 1 Then
                Me("DotTransp") = 1
            ElseIf value > 100 Then
                Me("DotTransp") = 100
            Else
                Me("DotTransp") = value
            End If
        End Set
    End Property
    <Category("Graph settings"), DisplayName("Filled dots")> <UserScopedSetting(), DefaultSettingValue("True")>
    Public Property SolidDots() As Boolean
        Get
            Return CBool(Me("SolidDots"))
        End Get
        Set(value As Boolean)
            Me("SolidDots") = value
        End Set
    End Property
#End Region


    <Category("Graph settings"), DisplayName("Show mean and std.dev.")> <UserScopedSetting(), DefaultSettingValue("True")> _
    Public Property ShowMeanAndSigma() As Boolean
        Get
            Return CBool(Me("ShowMeanAndSigma"))
        End Get
        Set(value As Boolean)
            Me("ShowMeanAndSigma") = value
        End Set
    End Property
    ''' <summary>
    ''' Centralised color of the (in)active marker.
    ''' </summary>
    <Category("Graph settings"), DisplayName("Marker color")> <UserScopedSetting(), DefaultSettingValue("Fuchsia")> _
    Public Property MarkerColor() As System.Windows.Media.Color
        Get
            ' Colours are WPF System.Windows.Media.Color structures, so returning Nothing when no
            ' value is stored yields the default Color value rather than a null reference; the two
            ' colour properties below behave the same way.
            Dim o As Object = Me("MarkerColor")
            If o Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(o, System.Windows.Media.Color)
            End If
        End Get
        Set(value As System.Windows.Media.Color)
            Me("MarkerColor") = value
        End Set
    End Property
    <Category("Graph settings"), DisplayName("Fixed dots color")> <UserScopedSetting(), DefaultSettingValue("Tomato")> _
    Public Property FixedDotsColor() As System.Windows.Media.Color
        Get
            Dim o As Object = Me("FixedDotsColor")
            If o Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(o, System.Windows.Media.Color)
            End If
        End Get
        Set(value As System.Windows.Media.Color)
            Me("FixedDotsColor") = value
        End Set
    End Property

    <Category("Graph settings"), DisplayName("Default set color")> <UserScopedSetting(), DefaultSettingValue("Gray")> _
    Public Property DefPlotColor() As System.Windows.Media.Color
        Get
            Dim o As Object = Me("DefPlotColor")
            If o Is Nothing Then
                Return Nothing
            Else
                Return DirectCast(o, System.Windows.Media.Color)
            End If
        End Get
        Set(value As System.Windows.Media.Color)
            Me("DefPlotColor") = value
        End Set
    End Property

    Public Overrides Sub ApplySettingsToGraphPane(graph As ZedGraph.GraphPane)
        ' Base settings are applied first, so the per-curve values set below are applied after
        ' them.
        MyBase.ApplySettingsToGraphPane(graph)
        ' The loop variable's type casts every curve to LineItem, so a pane holding any other
        ' curve type throws InvalidCastException here.
        For Each li As LineItem In graph.CurveList
            li.Symbol.Size = DotSize

            ' Filled dots get a solid symbol fill; otherwise the fill is turned off and only the
            ' symbol outline is drawn.
            If SolidDots Then
                li.Symbol.Fill.Type = FillType.Solid
            Else
                li.Symbol.Fill.Type = FillType.None
            End If

        Next
    End Sub

End Class
