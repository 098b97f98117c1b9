' Shows a dot plot of image channel height against side scatter height and splits particles into
' three image focus sets (below, in and above focus) by a ratio range from lowerLimit to
' upperLimit. Construction finds the workspace's existing focus sets, takes the limits from them
' and creates any missing set. It then writes the limits back into the sets and into the numeric
' limit controls. Editing those controls sends the new limits to the workspace controller, and
' UpdateLimits pushes limits to every such plot, which then refreshes its sets, count texts and
' focus lines.
Imports CytoClus4.DotMDI
Imports SolraVik.CytoSettings
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik
Public Class ImageFocusMDIItem
    Inherits DotMDIItem

    Private WithEvents _imageFocusLimits As ctrlImageFocusLimits

    ''' <summary>
    ''' Default ratio limits, used when the workspace has no focus sets to read them from.
    ''' </summary>
    Public lowerLimit As Single = 0.5
    Public upperLimit As Single = 1.5
    ''' <summary>
    ''' Count texts for the three sets, drawn beside the focus lines; they read "unknown" until
    ''' UpdateImageFocusSets finds the matching set.
    ''' </summary>
    Public aboveCount, insideCount, belowCount As String

    ''' <summary>
    ''' Starts True so limit change events raised while the item is being built are ignored;
    ''' InitImageFocusPlot clears it once setup is done.
    ''' </summary>
    Private ignoreLimitChangeEvents As Boolean = True

    Sub New(workspace As WorkFile)
        ' getChannelDef runs before the base constructor and throws when the settings lack a side
        ' scatter or image channel.
        MyBase.New(workspace, getChannelDef(workspace.Datafile.CytoSettings))
        belowCount = "unknown"
        insideCount = "unknown"
        aboveCount = "unknown"
        InitImageFocusPlot()
    End Sub

    Private Sub InitImageFocusPlot()
        Dim s As DotMDI = DirectCast(_WPFControl, DotMDI)
        _imageFocusLimits = s._imageFocusLimits
        _imageFocusLimits.Enabled = True

        InitImageFocusSets()
        UpdateImageFocusSets()

        s.ShowImageFocusLimits()
        ignoreLimitChangeEvents = False
    End Sub

    Private Sub InitImageFocusSets()
        Dim imageFocus As ImageFocusSet
        Dim backFocus As ImageFocusSet = Nothing
        Dim infocusFocus As ImageFocusSet = Nothing
        Dim forFocus As ImageFocusSet = Nothing

        ' If several sets share a focus value, the last one in the list decides the limits; a
        ' below set gives lowerLimit as its ratioMax plus the 0.000001 gap, and an above set gives
        ' upperLimit as its ratioMin minus that gap.
        For Each set1 As CytoSet In _workspaceFile.Sets
            imageFocus = TryCast(set1, ImageFocusSet)
            If imageFocus Is Nothing Then
            Else
                Select Case imageFocus.Focus
                    Case ImageFocusSet.FocusEnum.BelowFocus
                        backFocus = imageFocus
                        lowerLimit = backFocus.ratioMax + 0.000001F

                    Case ImageFocusSet.FocusEnum.InFocus
                        infocusFocus = imageFocus
                        lowerLimit = infocusFocus.ratioMin
                        upperLimit = infocusFocus.ratioMax

                    Case ImageFocusSet.FocusEnum.AboveFocus
                        forFocus = imageFocus
                        upperLimit = forFocus.ratioMin - 0.000001F
                End Select
            End If
        Next

        ' Missing sets are built from the limits derived so far, with a 0.000001 gap between
        ' neighbours: with limits 0.5 and 1.5, above covers about 1.500001 to Single.MaxValue and
        ' below covers -Single.MaxValue to about 0.499999.
        If forFocus Is Nothing Then
            forFocus = New ImageFocusSet(ImageFocusSet.FocusEnum.AboveFocus, _workspaceFile.Datafile, upperLimit + 0.000001F, Single.MaxValue)
            forFocus.colorOfSet = Color.DarkRed
            _workspaceFile.WorkspaceController.addImageFocusSet(forFocus)
        End If

        If infocusFocus Is Nothing Then
            infocusFocus = New ImageFocusSet(ImageFocusSet.FocusEnum.InFocus, _workspaceFile.Datafile, lowerLimit, upperLimit)
            infocusFocus.colorOfSet = Color.DarkGreen
            _workspaceFile.WorkspaceController.addImageFocusSet(infocusFocus)
        End If

        If backFocus Is Nothing Then
            backFocus = New ImageFocusSet(ImageFocusSet.FocusEnum.BelowFocus, _workspaceFile.Datafile, -Single.MaxValue, lowerLimit - 0.000001F)
            backFocus.colorOfSet = Color.DarkBlue
            _workspaceFile.WorkspaceController.addImageFocusSet(backFocus)
        End If
    End Sub



    Public Shared Function CroppedTotal(imageSet As ImageFocusSet) As String
        ' Returns an empty string as soon as any particle is unprocessed, else the number of
        ' successful crops in brackets: three processed particles with two successful crops give "
        ' (2)", and an empty set gives " (0)".
        Dim total = 0
        For Each p1 As ImagedParticle In imageSet.Particles
            If p1.IsProcessed = False Then Return "" 'only return value if it is known

            If p1.CroppedResult = CytoImage.CropResultEnum.Succeeded Then total += 1
        Next

        Return String.Format(" ({0})", total)
    End Function

    Private Sub UpdateImageFocusSets()
        Dim imageFocus As ImageFocusSet
        Dim backFocus As ImageFocusSet = Nothing
        Dim infocusFocus As ImageFocusSet = Nothing
        Dim forFocus As ImageFocusSet = Nothing

        belowCount = "unknown"
        insideCount = "unknown"
        aboveCount = "unknown"
        ' Only locates the sets; unlike InitImageFocusSets it reads no limits from them, because
        ' here the limit fields are the source and are written into the sets.
        For Each set1 As CytoSet In _workspaceFile.Sets
            imageFocus = TryCast(set1, ImageFocusSet)
            If imageFocus Is Nothing Then
            Else
                Select Case imageFocus.Focus
                    Case ImageFocusSet.FocusEnum.BelowFocus
                        backFocus = imageFocus

                    Case ImageFocusSet.FocusEnum.InFocus
                        infocusFocus = imageFocus

                    Case ImageFocusSet.FocusEnum.AboveFocus
                        forFocus = imageFocus
                End Select
            End If
        Next


        If Not backFocus Is Nothing Then
            backFocus.ratioMin = -Single.MaxValue
            backFocus.ratioMax = lowerLimit - 0.000001F

            ' The count text is the particle total followed by the cropped total, such as "120
            ' (87)", or just "120" while any particle in the set is unprocessed.
            belowCount = backFocus.ParticleIndices.Count.ToString & (CroppedTotal(backFocus))
        Else
            belowCount = "unknown"
        End If

        If Not infocusFocus Is Nothing Then
            infocusFocus.ratioMin = lowerLimit
            infocusFocus.ratioMax = upperLimit

            insideCount = infocusFocus.ParticleIndices.Count.ToString & (CroppedTotal(infocusFocus))
        Else
            insideCount = "unknown"
        End If

        If Not forFocus Is Nothing Then
            forFocus.ratioMin = upperLimit + 0.000001F
            forFocus.ratioMax = Single.MaxValue

            aboveCount = forFocus.ParticleIndices.Count.ToString & (CroppedTotal(forFocus))
        Else
            aboveCount = "unknown"
        End If

        ' The flag is raised while the controls are set, so the ImageFocusLimitsChanged events
        ' this raises do not send the same limits back to the controller.
        ignoreLimitChangeEvents = True
        _imageFocusLimits.nudFocusRangeMin.Value = CDec(lowerLimit)
        _imageFocusLimits.nudFocusRangeMax.Value = CDec(upperLimit)
        ignoreLimitChangeEvents = False
    End Sub

    Public Shared Function getChannelDef(cytoSettings As SolraVikSetting) As PlotSettings.DotPlotDefinition
        Dim sideScat = cytoSettings.getChannellistItemByType(ChannelTypesEnum.SideScat)
        Dim image = cytoSettings.getChannellistItemByType(ChannelTypesEnum.Image)

        ' Both channels are required, because they supply the two axes built below.
        If Object.Equals(sideScat, Nothing) OrElse Object.Equals(image, Nothing) Then
            Throw New SolraVikDoesNotHaveThisChannelException("You're trying to build an alignment plot for non-curvature machine!")
        End If

        ' X uses side scatter height and Y uses image channel height.
        Dim image_SideScat_X As New SingleAxis(sideScat, Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Height, cytoSettings)
        Dim image_SideScat_Y As New SingleAxis(image, Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Height, cytoSettings)

        Return New PlotSettings.DotPlotDefinition(image_SideScat_X, image_SideScat_Y)
    End Function

    Public Overrides Sub rePlot()
        ' This guard also covers OnSizeChanged, which replots on every resize.
        If WPFControl.IsLoaded = False Then
            'if not loaded, than plot can be called before window is constructed: exception is thrown
            Exit Sub
        End If
        MyBase.rePlot()
        ' Focus lines and counts are drawn after the base plot, from the current limit fields and
        ' count texts.
        Viewer.plotImageFocusLines(lowerLimit, upperLimit, aboveCount, insideCount, belowCount)
    End Sub

    Public Overrides Sub OnSizeChanged(ByVal sender As Object, ByVal e As System.Windows.SizeChangedEventArgs)
        rePlot()
    End Sub

    Public Shared Sub UpdateLimits(cytograms As List(Of DotMDIItem), lowerLimitNew As Single, upperLimitNew As Single)
        Dim c1 As ImageFocusMDIItem
        ' Items that are not ImageFocusMDIItem are skipped; each match gets both limits before its
        ' sets are updated, since UpdateImageFocusSets reads those two fields.
        For Each cytogram As DotMDIItem In cytograms
            c1 = TryCast(cytogram, ImageFocusMDIItem)
            If (Not c1 Is Nothing) Then
                c1.lowerLimit = lowerLimitNew
                c1.upperLimit = upperLimitNew
                With c1
                    .UpdateImageFocusSets()
                    .rePlot()
                End With
            End If
        Next

    End Sub


    Private Sub click() Handles _imageFocusLimits.ImageFocusLimitsChanged
        If ignoreLimitChangeEvents = True Then Exit Sub
        lowerLimit = CType(_imageFocusLimits.nudFocusRangeMin.Value, Single)
        upperLimit = CType(_imageFocusLimits.nudFocusRangeMax.Value, Single)

        ' Only the limit fields change here; the sets change only through the controller call,
        ' which is made only once the control is loaded.
        If WPFControl.IsLoaded Then
            _workspaceFile.WorkspaceController.updateImageFocusSets(lowerLimit, upperLimit)
        End If
    End Sub
End Class
