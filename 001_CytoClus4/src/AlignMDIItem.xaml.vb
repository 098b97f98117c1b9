Imports SolraVik.PlotSettings

''' <summary>
''' Dot plot of FWS L total against FWS R (Left) total with lower and upper alignment limit lines that
''' the user can adjust.
''' </summary>
Public Class AlignMDIItem
    Inherits DotMDIItem
    Private WithEvents _alignmentControl As ctrlSetAlignLimits


    Public Sub New(workspace As WorkFile)
        ' The plot definition must be built before the base constructor runs.
        ' initializeAlignmentPlot needs the WPF control that the base creates.
        MyBase.New(workspace, getAlignDef(workspace.Datafile.CytoSettings))
        initializeAlignmentPlot()
    End Sub

    ''' <summary>
    ''' Throws SolraVikDoesNotHaveThisChannelException when the settings lack an FWS L or a Left
    ''' channel. The X axis is FWS L total and the Y axis is Left total: the definition is named
    ''' "Total  FWS L - Total  FWS R", as WorkFile.addCytogram knows the alignment plot.
    ''' </summary>
    Public Shared Function getAlignDef(cytoSettings As SolraVik.CytoSettings.SolraVikSetting) As DotPlotDefinition
        Dim AlignDef As DotPlotDefinition

        Dim channelLength As SolraVik.CytoSettings.ChannelWrapper
        Dim channelLeftSettings As SolraVik.CytoSettings.ChannelWrapper

        channelLength = cytoSettings.getChannellistItemByType(SolraVik.CytoSettings.ChannelTypesEnum.FWSL)
        channelLeftSettings = cytoSettings.getChannellistItemByType(SolraVik.CytoSettings.ChannelTypesEnum.Left)

        'The channels should be there for this machine, if not, throw an exception
        If (Equals(channelLength, Nothing) OrElse Equals(channelLeftSettings, Nothing)) Then Throw New SolraVik.SolraVikDoesNotHaveThisChannelException("You're trying to build an alignment plot for non-curvature machine!")

        'Construct the axis and the plot definition
        Dim axisChannel1Settings As SolraVik.Data.Analysis.SingleAxis
        axisChannel1Settings = New SolraVik.Data.Analysis.SingleAxis(channelLength, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.IntegratedValue, cytoSettings)
        Dim axisChannel2Settings As SolraVik.Data.Analysis.SingleAxis
        axisChannel2Settings = New SolraVik.Data.Analysis.SingleAxis(channelLeftSettings, SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.IntegratedValue, cytoSettings)
        AlignDef = New SolraVik.PlotSettings.DotPlotDefinition(axisChannel1Settings, axisChannel2Settings)

        Return AlignDef
    End Function

    Private Sub initializeAlignmentPlot()
        Dim m As DotMDI = _WPFControl
        ' The limit controls must be shown before _alignLimits is read and wired to the
        ' alignLimitsChanged handler.
        m.ShowAlignLimits()

        _alignmentControl = m._alignLimits

        _alignmentControl.Enabled = True
        ' Draws the initial limits so the lines appear before any replot or limit change.
        Viewer.plotAlignmentLines(_alignmentControl.numLower.Value, _alignmentControl.numUpper.Value)
    End Sub

    Public Overrides Sub rePlot()
        If Not WPFControl.IsLoaded Then Exit Sub 'Recursion bug fix
        MyBase.rePlot()
        ' Runs after the base replot so the current lower and upper limits are drawn again on the
        ' refreshed plot.
        Viewer.plotAlignmentLines(_alignmentControl.numLower.Value, _alignmentControl.numUpper.Value)
    End Sub

    Public Overrides Sub OnSizeChanged(sender As Object, e As Windows.SizeChangedEventArgs)
        If Not WPFControl.IsLoaded Then Exit Sub 'Recursion bug fix
        Viewer.rePlot()
        Viewer.plotAlignmentLines(_alignmentControl.numLower.Value, _alignmentControl.numUpper.Value)
    End Sub

    Private Sub click() Handles _alignmentControl.alignLimitsChanged
        If Not WPFControl.IsLoaded Then Exit Sub 'Recursion bug fix
        ' Only the lines are redrawn here. A limit change does not replot the points.
        Viewer.plotAlignmentLines(_alignmentControl.numLower.Value, _alignmentControl.numUpper.Value)
    End Sub
End Class
