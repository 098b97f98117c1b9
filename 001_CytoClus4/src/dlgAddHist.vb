Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.PlotSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.GUI

''' <summary>
''' Adds a histogram: the axis, the number of bins and the drawing options, with a live preview on
''' the active work file.
''' </summary>
Public Class dlgAddHist

    Dim WithEvents _axisSelector As ctrlAxisSelector
    Dim _preview As ctrlHistogram
    Dim _wsc As WorkspaceController
    Dim _definition As HistPlotDefinition

    Public Sub New(ByRef w As WorkspaceController)
        Me.New(w.getActiveWorkFile().Datafile)
        _wsc = w
        addPreview(w.getActiveWorkFile())
    End Sub

    ''' <summary>
    ''' The axis and options only; the workspace constructor adds the preview.
    ''' </summary>
    Private Sub New(ByVal datafile As DataFileWrapper)
        InitializeComponent()
        Me.Icon = Utils.UImage.IconFromBitmap(My.Resources.icon_addplot)
        _axisSelector = New ctrlAxisSelector(datafile)
        _axisSelector.ShowLogCheck = False
        _axisSelector.Parent = grpAxis
        _axisSelector.Dock = DockStyle.Fill
        ' Starts on the Height of the first channel; the selector raises NewAxisSelected for it.
        _axisSelector.setValue(New SingleAxis(datafile.CytoSettings.ChannelList(0), Channel.ChannelData.ParameterSelector.Height, datafile.CytoSettings))
        ' Hooked up once the definition exists; the designer's initial value raises ValueChanged.
        nudBins.Value = _definition.NumberOfBins
        AddHandler nudBins.ValueChanged, AddressOf nudBins_ValueChanged
    End Sub

    Private Sub addPreview(ByVal wf As WorkFile)
        _preview = New ctrlHistogram()
        _preview.initialize(wf, _definition, ctrlHistogram.HistogramMode.Preview)
        _preview.Dock = DockStyle.Fill
        tblMain.Controls.Add(_preview, 1, 0)
    End Sub

    Public ReadOnly Property Definition As HistPlotDefinition
        Get
            Return _definition
        End Get
    End Property

    Private Sub _axisSelector_NewAxisSelected(thisAxis As Axis) Handles _axisSelector.NewAxisSelected
        If _definition Is Nothing Then
            _definition = New HistPlotDefinition(thisAxis)
        Else
            _definition.Axis = thisAxis
        End If
        If _preview IsNot Nothing Then
            _preview.Axis = thisAxis
        End If
    End Sub

    Private Sub nudBins_ValueChanged(sender As Object, e As EventArgs)
        _definition.NumberOfBins = CInt(nudBins.Value)
        If _preview IsNot Nothing Then _preview.Definition.NumberOfBins = _definition.NumberOfBins
    End Sub

    Private Sub chkLogScale_CheckedChanged(sender As Object, e As EventArgs) Handles chkLogScale.CheckedChanged
        _definition.LogScale = chkLogScale.Checked
        If _preview IsNot Nothing Then _preview.Definition.LogScale = _definition.LogScale
    End Sub

    Private Sub chkCumulative_CheckedChanged(sender As Object, e As EventArgs) Handles chkCumulative.CheckedChanged
        _definition.CumulativeMode = chkCumulative.Checked
        If _preview IsNot Nothing Then _preview.Definition.CumulativeMode = _definition.CumulativeMode
    End Sub

    Private Sub chkNormal_CheckedChanged(sender As Object, e As EventArgs) Handles chkNormal.CheckedChanged
        _definition.OverlayNormalDistribution = chkNormal.Checked
        If _preview IsNot Nothing Then _preview.Definition.OverlayNormalDistribution = _definition.OverlayNormalDistribution
    End Sub

    Private Sub chkThreeSigma_CheckedChanged(sender As Object, e As EventArgs) Handles chkThreeSigma.CheckedChanged
        _definition.ThreeSigmaRange = chkThreeSigma.Checked
        If _preview IsNot Nothing Then _preview.Definition.ThreeSigmaRange = _definition.ThreeSigmaRange
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' A histogram of an axis that is already shown keeps the dialog open.
        If _wsc.containsHistogram(_definition.Axis) Then
            MsgBox("A histogram of this axis already exists in the workspace. Please choose a different axis.", MsgBoxStyle.Information, "Duplicate histogram selected")
            Exit Sub
        End If
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
