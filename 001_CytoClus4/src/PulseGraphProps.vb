' Holds user-scoped display settings for pulse-shape plots and applies them to a ZedGraph pane.
' Each property reads and writes the base class's keyed store under its own name, converting the
' stored value to the property type. ApplySettingsToGraphPane first applies the base settings,
' then sets the axis title, margin, scale base dimension and curve line widths, and, when a text
' label is given, styles it and adds or removes it according to ShowLLabel.
Imports ZedGraph
Imports System.ComponentModel
Imports System.Drawing
Imports log4net

''' <summary>
''' Graphpane specifically for pulse shapes
''' </summary>
''' <remarks></remarks>
Public Class PulseGraphProps
    Inherits PlotProperties

    ''' <summary>
    ''' Interpolate and smooth curves between datapoints.
    ''' </summary>
    <Category("Particle viewer settings")>
    <DisplayName("Anti-aliasing (curves)")>
    <System.Configuration.UserScopedSettingAttribute()>
    <System.Configuration.DefaultSettingValueAttribute("true")>
    Public Property CurvesAntiAliasing() As Boolean
        Get
            Return CBool(Me("CurvesAntiAliasing"))
        End Get
        Set(ByVal value As Boolean)
            Me("CurvesAntiAliasing") = value
        End Set
    End Property


    ''' <summary>
    ''' Marked read-only, so a property grid shows this value but does not let the user edit it.
    ''' </summary>
    <Category("Particle viewer settings")>
    <DisplayName("Line smoothing")>
    <System.Configuration.UserScopedSettingAttribute()>
    <[ReadOnly](True)>
    <System.Configuration.DefaultSettingValueAttribute("0.01")>
    Public Property SmoothTension() As Single
        Get
            Return CSng(Me("SmoothTension"))
        End Get
        Set(ByVal value As Single)
            Me("SmoothTension") = value
        End Set
    End Property

    <Category("Particle viewer settings")>
    <DisplayName("Show lengths label")>
    <System.Configuration.UserScopedSettingAttribute()>
    <System.Configuration.DefaultSettingValueAttribute("True")>
    Public Property ShowLLabel() As Boolean
        Get
            Return CBool(Me("ShowLLabel"))
        End Get
        Set(ByVal value As Boolean)
            Me("ShowLLabel") = value
        End Set
    End Property
    <Category("Particle viewer settings")>
    <DisplayName("Base dimension for scaling (cm)")>
    <System.Configuration.UserScopedSettingAttribute()>
    <System.Configuration.DefaultSettingValueAttribute("2.362204724409449")>
    Public Property Basedimension() As Double
        Get
            ' The stored value is in inches and is returned in centimetres; the default
            ' 2.362204724409449 reads back as 6.0 cm, and the setter divides by 2.54 so the round
            ' trip keeps the stored unit.
            Return CDbl(Me("Basedimension")) * 2.54
        End Get
        Set(ByVal value As Double)
            Me("Basedimension") = (value / 2.54)
        End Set
    End Property
    <Category("Particle viewer settings")>
    <DisplayName("Show image thumbnail")>
    <System.Configuration.UserScopedSettingAttribute()>
    <System.Configuration.DefaultSettingValueAttribute("True")>
    Public Property ShowIIFThumb() As Boolean
        Get
            Return CBool(Me("ShowIIFThumb"))
        End Get
        Set(ByVal value As Boolean)
            Me("ShowIIFThumb") = value
        End Set
    End Property
    <Category("Particle viewer settings")>
    <DisplayName("Show arrival time")>
    <System.Configuration.UserScopedSettingAttribute()>
    <System.Configuration.DefaultSettingValueAttribute("False")>
    Public Property ShowArrivalTime() As Boolean
        Get
            Return CBool(Me("ShowArrivalTime"))
        End Get
        Set(ByVal value As Boolean)
            Me("ShowArrivalTime") = value
        End Set
    End Property

    Public Overrides Sub ApplySettingsToGraphPane(ByVal gp As GraphPane)
        MyBase.ApplySettingsToGraphPane(gp)
        ' Passes no label, so the overload skips the label block and only the pane itself is
        ' styled.
        ApplySettingsToGraphPane(gp, Nothing)
    End Sub
    Public Overloads Sub ApplySettingsToGraphPane(ByVal gp As GraphPane, ByVal propLabel As TextObj)
        MyBase.ApplySettingsToGraphPane(gp)
        With gp
            .XAxis.Title.Text = "Signal Length (μm)"

            .Margin.Bottom = 2
            ' Converts the getter's centimetre figure back to inches, for example 2.3622 with the default.
            .BaseDimension = CSng(Basedimension / 2.54)
            ' Every curve in the list is taken as a LineItem; another curve type would fail the
            ' cast in this loop.
            For Each ci As LineItem In .CurveList
                ci.Line.Width = Me.LineWidth
            Next

            ' Comparing with Nothing means the label block runs only when a label was passed.
            If Not Object.Equals(propLabel, Nothing) Then
                ' The label font comes from LabelFont, but its size is then fixed at 9 points and
                ' its border hidden regardless of that setting.
                propLabel.FontSpec = Me.fontToFontSpec(LabelFont)

                propLabel.FontSpec.FontColor = LabelColor
                propLabel.FontSpec.Size = 9
                propLabel.FontSpec.StringAlignment = Drawing.StringAlignment.Near
                propLabel.FontSpec.Border.IsVisible = False
                If Me.ShowLLabel Then
                    ' The label is added only when it is not already in the list, so a single
                    ' Remove takes it away again.
                    If Not .GraphObjList.Contains(propLabel) Then .GraphObjList.Add(propLabel)
                Else
                    .GraphObjList.Remove(propLabel)
                End If
            End If
        End With
    End Sub
End Class
