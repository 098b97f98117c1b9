' Holds user-scoped plot appearance settings stored through ApplicationSettingsBase and copies
' them onto a ZedGraph GraphPane. Each property reads and writes the base class's string-keyed
' store, with defaults taken from the DefaultSettingValue strings and converted to Boolean, Color,
' Font or Single. ApplySettingsToGraphPane is the path from stored settings to a chart: it turns
' the fonts into FontSpecs through fontToFontSpec, then sets colors, gridlines, scale margins and
' the legend. The Category and DisplayName attributes group and label the settings when they are
' shown in a property grid.
Imports ZedGraph
Public Class PlotProperties
    Inherits System.Configuration.ApplicationSettingsBase

    Public Sub New()
        MyBase.New()
    End Sub
    Public Const mu = "μ"
    ''' <summary>
    ''' Used as the DefaultSettingValue for both font settings, so it must stay a string the Font
    ''' type converter can parse: a family name, a comma, then a size with its unit.
    ''' </summary>
    Public Const defaultFontName As String = "Microsoft Sans Serif, 11pt"
    ''' <summary>
    ''' Copies only the family name, the point size and the bold, italic and underline flags;
    ''' because SizeInPoints is used, a font measured in another unit still yields a point size. The
    ''' color always starts black, so a caller wanting another color must set FontColor on the
    ''' returned spec afterwards. Each call returns a new FontSpec, so specs given to different
    ''' chart parts can be changed independently.
    ''' </summary>
    Public Function fontToFontSpec(f As Drawing.Font) As FontSpec
        Dim ret As New FontSpec(f.FontFamily.Name, f.SizeInPoints, Drawing.Color.Black, f.Bold, f.Italic, f.Underline)
        ret.Border.IsVisible = False
        Return ret
    End Function
    <System.ComponentModel.Category("Grid settings"), _
    System.ComponentModel.DisplayName("Minor gridlines visible"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("True")> _
    Public Property MinorGrid() As Boolean
        Get
            ' The base-class indexer returns Object, so each getter casts to the property's type;
            ' the key string must match the setting's property name, or the lookup fails.
            Return CType(Me("MinorGrid"), Boolean)
        End Get
        Set
            Me("MinorGrid") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Grid settings"), _
    System.ComponentModel.DisplayName("Minor grid color"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("LightGray")>
    Public Property MinorGridColor() As Drawing.Color
        Get
            Return CType(Me("MinorGridColor"), Drawing.Color)
        End Get
        Set
            Me("MinorGridColor") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Grid settings"), _
    System.ComponentModel.DisplayName("Major gridlines visible"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("True")>
    Public Property MajorGrid() As Boolean
        Get
            Return CType(Me("MajorGrid"), Boolean)
        End Get
        Set
            Me("MajorGrid") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Grid settings"), _
    System.ComponentModel.DisplayName("Major grid color"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("LightGray")>
    Public Property MajorGridColor() As Drawing.Color
        Get
            Return CType(Me("MajorGridColor"), Drawing.Color)
        End Get
        Set
            Me("MajorGridColor") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Display legend"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("False")>
    Public Property ShowLegend() As Boolean
        Get
            Return CType(Me("ShowLegend"), Boolean)
        End Get
        Set
            Me("ShowLegend") = Value
        End Set
    End Property
    ''' <summary>
    ''' Browsable(False) keeps this setting out of a property grid while it is still saved and
    ''' loaded like the others.
    ''' </summary>
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Anti-aliasing"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("False"), _
    System.ComponentModel.Browsable(False)>
    Public Property AntiAliasing() As Boolean
        Get
            Return CType(Me("AntiAliasing"), Boolean)
        End Get
        Set
            Me("AntiAliasing") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Axis label font"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue(defaultFontName)>
    Public Property LabelFont() As Drawing.Font
        Get
            Return CType(Me("LabelFont"), Drawing.Font)
        End Get
        Set
            Me("LabelFont") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Axis scale font"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue(defaultFontName)>
    Public Property ScaleFont() As Drawing.Font
        Get
            Return CType(Me("ScaleFont"), Drawing.Font)
        End Get
        Set
            Me("ScaleFont") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Axis label color"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("Black")>
    Public Property LabelColor() As Drawing.Color
        Get
            Return CType(Me("LabelColor"), Drawing.Color)
        End Get
        Set
            Me("LabelColor") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Background color"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("White")>
    Public Property BackColor() As Drawing.Color
        Get
            Return CType(Me("BackColor"), Drawing.Color)
        End Get
        Set
            Me("BackColor") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Axis color"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("Black")>
    Public Property AxisColor() As Drawing.Color
        Get
            Return CType(Me("AxisColor"), Drawing.Color)
        End Get
        Set
            Me("AxisColor") = Value
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Line width"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("1.8")>
    Public Property LineWidth() As Single
        Get
            Return CType(Me("LineWidth"), Single)
        End Get
        Set(ByVal value As Single)
            ' Clamps to the range 1 to 8 before storing: 0.5 is saved as 1.0, 12 as 8.0, and 2.5
            ' is kept as given. Only this setter applies the check, so values loaded from the
            ' settings store do not pass through it.
            If value < 1 Then
                Me("LineWidth") = 1.0F
            ElseIf value > 8 Then
                Me("LineWidth") = 8.0F
            Else
                Me("LineWidth") = value
            End If
        End Set
    End Property
    <System.ComponentModel.Category("Graph settings"), _
    System.ComponentModel.DisplayName("Autoscale fonts"), _
    System.Configuration.UserScopedSetting(), _
    System.Configuration.DefaultSettingValue("False")>
    Public Property AutoScaleFonts() As Boolean
        Get
            Return CType(Me("AutoScaleFonts"), Boolean)
        End Get
        Set
            Me("AutoScaleFonts") = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads the current settings on every call, so a pane reflects changed settings only after
    ''' this runs again.
    ''' </summary>
    Public Overridable Sub ApplySettingsToGraphPane(ByVal graph As GraphPane)

        With graph
            .Title.IsVisible = False
            .Border.IsVisible = False
            ' The FontSpecs are assigned before the FontColor, Angle and IsAntiAlias lines below,
            ' because assigning a spec replaces the object those later lines modify; doing it the
            ' other way round would discard the colors and angles.
            .XAxis.Title.FontSpec = fontToFontSpec(Me.LabelFont)
            .YAxis.Title.FontSpec = fontToFontSpec(Me.LabelFont)
            .XAxis.Scale.FontSpec = fontToFontSpec(Me.ScaleFont)
            .YAxis.Scale.FontSpec = fontToFontSpec(Me.ScaleFont)
            .IsFontsScaled = AutoScaleFonts
            'gridlines
            .XAxis.MajorGrid.IsVisible = MajorGrid
            .YAxis.MajorGrid.IsVisible = MajorGrid
            .XAxis.MajorGrid.Color = MajorGridColor
            .YAxis.MajorGrid.Color = MajorGridColor
            ' A DashOff of 0 leaves no gap between dashes, so major gridlines are drawn unbroken
            ' while minor ones get gaps of 0.7.
            .XAxis.MajorGrid.DashOff = 0
            .YAxis.MajorGrid.DashOff = 0
            .XAxis.MinorGrid.IsVisible = MinorGrid
            .YAxis.MinorGrid.IsVisible = MinorGrid
            .XAxis.MinorGrid.Color = MinorGridColor
            .YAxis.MinorGrid.Color = MinorGridColor
            .XAxis.MinorGrid.DashOff = 0.7
            .YAxis.MinorGrid.DashOff = 0.7
            .XAxis.Scale.FontSpec.FontColor = LabelColor
            .YAxis.Scale.FontSpec.FontColor = LabelColor
            .YAxis.Scale.FontSpec.Angle = 90
            ' Zero grace keeps the automatic scale range at the data's minimum and maximum instead
            ' of padding it beyond them.
            .XAxis.Scale.MaxGrace = 0
            .XAxis.Scale.MinGrace = 0
            .YAxis.Scale.MaxGrace = 0
            .YAxis.Scale.MinGrace = 0
            .XAxis.Title.FontSpec.FontColor = LabelColor
            .YAxis.Title.FontSpec.FontColor = LabelColor
            .YAxis.Title.FontSpec.Angle = 180
            .XAxis.Color = AxisColor
            .YAxis.Color = AxisColor
            .XAxis.MinorTic.Color = AxisColor
            .XAxis.MajorTic.Color = AxisColor
            .YAxis.MinorTic.Color = AxisColor
            .YAxis.MajorTic.Color = AxisColor
            .XAxis.Scale.FontSpec.IsAntiAlias = False
            .YAxis.Scale.FontSpec.IsAntiAlias = False
            .XAxis.Title.FontSpec.IsAntiAlias = False
            .YAxis.Title.FontSpec.IsAntiAlias = False
            .Chart.Fill.Color = Me.BackColor
            ' A solid fill makes the chart area behind the curves show the single BackColor.
            .Chart.Fill.Type = FillType.Solid
            .Chart.Fill.IsVisible = True
            .Chart.Border.Color = Me.AxisColor
            .Legend.IsVisible = ShowLegend
            .Legend.Position = LegendPos.TopCenter
            .Legend.Border.Color = Drawing.Color.Transparent
            .Legend.Gap = 0.8
            ' The legend font follows LabelFont but keeps fontToFontSpec's black color, since
            ' LabelColor is applied only to the axis scale and title texts.
            .Legend.FontSpec = fontToFontSpec(Me.LabelFont)
        End With
    End Sub
End Class
