' A user control that builds an analysis axis either from one channel and parameter choice or as
' the ratio of two such choices. It hosts two selector controls: the numerator selector is always
' shown, and the denominator selector is shown only while the ratio box is checked. A change from
' either selector, or a toggle of the ratio box, runs updateAxis. updateAxis rebuilds the axis and
' raises NewAxisSelected only when the selectors it needs are complete. setValue pushes an
' existing axis back into the selectors, and clicks on the log box are only passed out through
' LogChanged.
Namespace GUI
Public Class ctrlAxisSelector
    Private WithEvents CtrlChannelParameterSelectorNum As ctrlChannelParameterSelector
    Private WithEvents CtrlChannelParameterSelectorDen As ctrlChannelParameterSelector

    Public Event NewAxisSelected(thisAxis As SolraVik.Data.Analysis.Axis)
    Public Event LogChanged(isLog As Boolean)

    ''' <summary>
    ''' Holds the last complete axis. It is Nothing until a choice first completes, and it keeps its
    ''' old value while the current selection is incomplete.
    ''' </summary>
    Private _myAxis As SolraVik.Data.Analysis.Axis

    ''' <summary>
    ''' Places the numerator selector in row 0 in listbox mode. Places the denominator selector in
    ''' row 2 in dropdown mode and hides it until ratio mode is turned on.
    ''' </summary>
    Public Sub New(datafile As Data.DataFileWrapper)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CtrlChannelParameterSelectorNum = New ctrlChannelParameterSelector(datafile.CytoSettings, ctrlChannelParameterSelector.channelParameterSelectorMode.listboxes)
        CtrlChannelParameterSelectorNum.Parent = Me.tableLayout1
        tableLayout1.SetCellPosition(CtrlChannelParameterSelectorNum, New TableLayoutPanelCellPosition(0, 0))
        ' Percent rows share space in proportion to each other, so 1 here and 0.5/0.5 later act as
        ' weights rather than literal percentages.
        tableLayout1.RowStyles(0).SizeType = SizeType.Percent
        tableLayout1.RowStyles(0).Height = 1

        CtrlChannelParameterSelectorDen = New ctrlChannelParameterSelector(datafile.CytoSettings, ctrlChannelParameterSelector.channelParameterSelectorMode.dropdowns)
        CtrlChannelParameterSelectorDen.Parent = Me.tableLayout1
        Me.tableLayout1.SetCellPosition(CtrlChannelParameterSelectorDen, New TableLayoutPanelCellPosition(0, 2))
        CtrlChannelParameterSelectorDen.Dock = DockStyle.Fill
        CtrlChannelParameterSelectorDen.Visible = False
    End Sub

    Public Property ShowLogCheck As Boolean
        Get
            Return chkLog.Visible
        End Get
        Set(value As Boolean)
            chkLog.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' In ratio mode both selectors must be complete. Otherwise only the numerator counts, so an
    ''' incomplete hidden denominator does not matter.
    ''' </summary>
    Public ReadOnly Property isComplete As Boolean
        Get
            isComplete = False
            If chkRatio.Checked Then
                'Both must be complete
                isComplete = CtrlChannelParameterSelectorNum.isComplete AndAlso CtrlChannelParameterSelectorDen.isComplete
            Else
                'Channel Parameter selector a single channel
                isComplete = CtrlChannelParameterSelectorNum.isComplete
            End If
        End Get
    End Property

    ''' <summary>
    ''' Checking the box splits rows 0 and 2 evenly and switches the numerator to dropdowns so both
    ''' selectors fit. Unchecking the box gives row 0 the full height and returns the numerator to
    ''' listboxes.
    ''' </summary>
    Private Sub chkRatio_CheckedChanged(sender As Object, e As EventArgs) Handles chkRatio.CheckedChanged
        If chkRatio.Checked Then
            tableLayout1.RowStyles(0).SizeType = SizeType.Percent
            tableLayout1.RowStyles(0).Height = 0.5
            tableLayout1.RowStyles(2).SizeType = SizeType.Percent
            tableLayout1.RowStyles(2).Height = 0.5
            CtrlChannelParameterSelectorNum.changeMode(ctrlChannelParameterSelector.channelParameterSelectorMode.dropdowns)
            CtrlChannelParameterSelectorDen.Visible = True
            lblDivision.Visible = True
        Else
            tableLayout1.RowStyles(0).SizeType = SizeType.Percent
            tableLayout1.RowStyles(0).Height = 1.0
            tableLayout1.RowStyles(2).SizeType = SizeType.Percent
            tableLayout1.RowStyles(2).Height = 0

            CtrlChannelParameterSelectorNum.changeMode(ctrlChannelParameterSelector.channelParameterSelectorMode.listboxes)
            CtrlChannelParameterSelectorDen.Visible = False
            lblDivision.Visible = False
        End If

        ' If the new mode's selection is incomplete, no event is raised and Axis still returns the
        ' axis from the previous mode.
        updateAxis()
    End Sub

    Private Sub updateAxis()
        If Not chkRatio.Checked Then
            If CtrlChannelParameterSelectorNum.isComplete Then
                'ctrlChannelParameterSelector provides a valid choice
                _myAxis = CtrlChannelParameterSelectorNum.Axis
                ' Setting Checked in code does not raise Click, so this sync does not fire
                ' LogChanged.
                chkLog.Checked = _myAxis.isLog
                RaiseEvent NewAxisSelected(_myAxis)
            End If
        Else
            'Ratio axis
            If CtrlChannelParameterSelectorDen.isComplete AndAlso CtrlChannelParameterSelectorNum.isComplete Then
                'ctrlChannelParameterSelector provides a valid choice
                _myAxis = New SolraVik.Data.Analysis.RatioAxis(CtrlChannelParameterSelectorNum.Axis, CtrlChannelParameterSelectorDen.Axis)
                chkLog.Checked = _myAxis.isLog
                RaiseEvent NewAxisSelected(_myAxis)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting chkRatio.Checked to a different value first runs chkRatio_CheckedChanged, which
    ''' calls updateAxis on the old selection. The selectors are then filled and updateAxis runs
    ''' again, so listeners may get two NewAxisSelected events. An axis that is neither SingleAxis
    ''' nor RatioAxis, or Nothing, changes nothing.
    ''' </summary>
    Public Sub setValue(axis As SolraVik.Data.Analysis.Axis)
        Dim singleAxis = TryCast(axis, SolraVik.Data.Analysis.SingleAxis)
        If Not Object.Equals(singleAxis, Nothing) Then
            chkRatio.Checked = False
            CtrlChannelParameterSelectorNum.setDirectly(singleAxis)
            updateAxis()
            Exit Sub
        End If

        Dim ratioAs = TryCast(axis, SolraVik.Data.Analysis.RatioAxis)
        If Not Object.Equals(ratioAs, Nothing) Then
            chkRatio.Checked = True
            CtrlChannelParameterSelectorNum.setDirectly(ratioAs.AxisNumerator)
            CtrlChannelParameterSelectorDen.setDirectly(ratioAs.AxisDenominator)
            updateAxis()
            Exit Sub
        End If
    End Sub

    Public ReadOnly Property Axis As SolraVik.Data.Analysis.Axis
        Get
            Return _myAxis
        End Get
    End Property

    ''' <summary>
    ''' Every selector change, from numerator or denominator, rebuilds the axis through updateAxis.
    ''' </summary>
    Private Sub CtrlChannelParameterSelector_NewChannel(ByRef channel As CytoSettings.ChannelWrapper) Handles CtrlChannelParameterSelectorNum.NewChannel
        updateAxis()
    End Sub

    Private Sub CtrlChannelParameterSelector_NewParameter(ByRef parameter As Data.ParticleHandling.Channel.ChannelData.ParameterSelector) Handles CtrlChannelParameterSelectorNum.NewParameter
        updateAxis()
    End Sub

    Private Sub CtrlChannelParameterSelectorDen_NewChannel(ByRef channel As CytoSettings.ChannelWrapper) Handles CtrlChannelParameterSelectorDen.NewChannel
        updateAxis()
    End Sub

    Private Sub CtrlChannelParameterSelectorDen_NewParameter(ByRef parameter As Data.ParticleHandling.Channel.ChannelData.ParameterSelector) Handles CtrlChannelParameterSelectorDen.NewParameter
        updateAxis()
    End Sub

    ''' <summary>
    ''' Click is used rather than CheckedChanged, so only a user click reports a log change and
    ''' updates made in code stay silent.
    ''' </summary>
    Private Sub chkLog_Click(sender As Object, e As EventArgs) Handles chkLog.Click
        RaiseEvent LogChanged(chkLog.Checked)
    End Sub
End Class
End Namespace
