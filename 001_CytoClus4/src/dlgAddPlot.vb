' Lets the user choose X and Y axes for a new dot plot, with a live preview and lists of preset
' and popular plots to pick from. The two axis selectors supply the xAxis and yAxis properties,
' and renewPreview reads both to redraw the preview viewport whenever a selector or list changes.
' OK refuses an axis pair the workspace already holds and records an accepted pair in the popular
' list. The caller then reads DotplotViewportDefinition to get the chosen plot.
Imports SolraVik.Data.Analysis
Imports SolraVik.PlotSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.GUI
Public Class dlgAddPlot
    Sub New()
        InitializeComponent()
        Me.Icon = Utils.UImage.IconFromBitmap(My.Resources.icon_addplot)
    End Sub

    Dim WithEvents _axisSelectorX As ctrlAxisSelector
    Dim WithEvents _axisSelectorY As ctrlAxisSelector

    Dim WithEvents _presetList As ctrlPlotListBox
    Dim WithEvents _popularList As ctrlPlotListBox
    Dim ctrlDotPlotPreview As ctrlDotPlotViewPort
    Dim _wsc As WorkspaceController
    ''' <summary>
    ''' Set while a redraw runs, so a nested call that arrives during plotting returns at once
    ''' instead of plotting again.
    ''' </summary>
    Private _renewing As Boolean = False

    Public Sub New(ByRef w As WorkspaceController)
        InitializeComponent()
        Me.Icon = Utils.UImage.IconFromBitmap(My.Resources.icon_addplot)
        _wsc = w
        Dim wf As WorkFile = _wsc.getActiveWorkFile()

        _axisSelectorX = New ctrlAxisSelector(wf.Datafile)
        _axisSelectorX.Parent = grpX
        _axisSelectorX.Dock = DockStyle.Fill
        ' Both selectors start on the first channel in the settings, X as height and Y as width,
        ' so the preview opens with a complete pair.
        _axisSelectorX.setValue(New SingleAxis(_wsc.Cytosettings.ChannelList(0), Channel.ChannelData.ParameterSelector.Height, _wsc.Cytosettings))

        _axisSelectorY = New ctrlAxisSelector(wf.Datafile)
        _axisSelectorY.Parent = grpY
        _axisSelectorY.Dock = DockStyle.Fill
        _axisSelectorY.setValue(New SingleAxis(_wsc.Cytosettings.ChannelList(0), Channel.ChannelData.ParameterSelector.Width, _wsc.Cytosettings))


        ctrlDotPlotPreview = New ctrlDotPlotViewPort()
        ' The preview reads its initial axes from the selectors, so both selectors must be created
        ' and given values before this call.
        ctrlDotPlotPreview.init(xAxis, yAxis, wf, True)
        Me.TableLayoutPanel3.Controls.Add(ctrlDotPlotPreview)
        ' Places the preview in column 1, row 0 of the layout panel.
        Me.TableLayoutPanel3.SetCellPosition(ctrlDotPlotPreview, New TableLayoutPanelCellPosition(1, 0))
        ctrlDotPlotPreview.Dock = DockStyle.Fill

        _presetList = New ctrlPlotListBox(_wsc.Cytosettings, New ctrlPlotListBox.PresetPlots)
        grpPresets.Controls.Add(_presetList)
        _presetList.Dock = DockStyle.Fill

        _popularList = New ctrlPlotListBox(_wsc.Cytosettings, New ctrlPlotListBox.PopularPlots)
        grpOftenRecentlyUsed.Controls.Add(_popularList)
        _popularList.Dock = DockStyle.Fill

        renewPreview()
    End Sub

    Private Sub renewPreview()
        If _renewing Then

            Exit Sub
        End If
        Using New ShowWaitCursor()
            _renewing = True
            ctrlDotPlotPreview.changeAxes(xAxis, yAxis)
            ctrlDotPlotPreview.plot()
            _renewing = False
        End Using
    End Sub

    Private Sub _axisSelectorX_LogChanged(isLog As Boolean) Handles _axisSelectorX.LogChanged
        ' The log flag is written onto the Axis object the selector returns, then the preview is
        ' redrawn with it.
        xAxis.isLog = isLog
        renewPreview()
    End Sub

    Private Sub _axisSelectorY_LogChanged(isLog As Boolean) Handles _axisSelectorY.LogChanged
        yAxis.isLog = isLog
        renewPreview()
    End Sub

    Private Sub NewAxisSelected(thisAxis As SolraVik.Data.Analysis.Axis) Handles _axisSelectorX.NewAxisSelected, _axisSelectorY.NewAxisSelected
        ' Selector events can fire while the constructor is still building the controls, for
        ' example when X gets its value before Y exists. Until all three controls are assigned,
        ' the event is ignored.
        If Object.Equals(_axisSelectorX, Nothing) OrElse Object.Equals(Nothing, _axisSelectorY) OrElse Object.Equals(ctrlDotPlotPreview, Nothing) Then
            Exit Sub
        End If
        ' The preview is redrawn only when both selectors hold a complete axis.
        If _axisSelectorX.isComplete AndAlso _axisSelectorY.isComplete Then
            renewPreview()
        End If

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As System.EventArgs) Handles btnOK.Click
        ' On a duplicate pair the dialog stays open, so the user can pick another combination.
        If _wsc.containsCytogram(xAxis, yAxis) Then
            MsgBox("This combination of axes already exists in the workspace. Please choose a different combination.", MsgBoxStyle.Information, "Duplicate plot selected")
            Exit Sub
        End If


        ' Records the accepted pair in the popular list before closing.
        _popularList.thisPlotIsAdded(New DotPlotDefinition(xAxis, yAxis))

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub _popularList_PlotSelected(def As DotPlotDefinition) Handles _popularList.PlotSelected, _presetList.PlotSelected
        ' Both selectors get their new axes before the single redraw, so the preview uses the full
        ' pair from the chosen definition.
        _axisSelectorX.setValue(def.xAxis)
        _axisSelectorY.setValue(def.yAxis)
        renewPreview()
    End Sub

    Private Sub dlgAddPlot_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If
    End Sub

    Public ReadOnly Property DotplotViewportDefinition() As DotPlotDefinition
        Get
            ' Taken from the preview, so it reflects the axes last applied by renewPreview.
            Return ctrlDotPlotPreview.Definition
        End Get
    End Property


    Private ReadOnly Property xAxis() As SolraVik.Data.Analysis.Axis
        Get
            Return _axisSelectorX.Axis
        End Get
    End Property

    Private ReadOnly Property yAxis() As SolraVik.Data.Analysis.Axis
        Get
            Return _axisSelectorY.Axis
        End Get
    End Property

    Private Sub LinkLabelMathPDF_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelMathPDF.LinkClicked


        Dim PDFfileName = ""
        ' For a ClickOnce network deployment the PDF is looked up in the deployment data
        ' directory. Otherwise it is looked up beside the executing assembly, whose CodeBase URI
        ' is converted to a local path first.
        If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
            PDFfileName = System.IO.Path.Combine(System.Deployment.Application.ApplicationDeployment.CurrentDeployment.DataDirectory,
           "CytoClusEquations.pdf")
        Else
            PDFfileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath),
           "CytoClusEquations.pdf")
        End If



        ' Opens the file with the viewer the shell associates with it.
        System.Diagnostics.Process.Start(PDFfileName)

    End Sub

End Class
