' A user control that lets the user pick one channel and one measured parameter, shown either as
' two dropdowns or as two list views inside TableLayoutPanel1. Both modes fill their lists in the
' order of the machine's ChannelList and ChannelData.ParameterNames, so a selected index maps
' straight back to a channel or parameter. User selections are forwarded as NewChannel and
' NewParameter events, while setDirectly selects silently. changeMode builds the other pair of
' controls, copies the selection across by index, then hides and disposes the old pair.
Imports SolraVik.Data.ParticleHandling.Channel

Namespace GUI
Public Class ctrlChannelParameterSelector
    Public Event NewParameter(ByRef parameter As ChannelData.ParameterSelector)
    Public Event NewChannel(ByRef channel As CytoSettings.ChannelWrapper)

    ''' <summary>
    ''' In list mode the channel list view is filled in the same order as this list, so a selected
    ''' index in the view is also an index here.
    ''' </summary>
    Private _channels As New List(Of CytoSettings.ChannelWrapper)
    ''' <summary>
    ''' With the parameterless constructor this keeps its default, the first enum value, so the
    ''' control behaves as dropdowns.
    ''' </summary>
    Private _mode As channelParameterSelectorMode
    Private _machine As CytoSettings.SolraVikSetting

    Public Enum channelParameterSelectorMode
        dropdowns
        listboxes
    End Enum

    Private WithEvents _ctrlChannelComboBox1 As ctrlChannelComboBox
    Private WithEvents _ctrlParameterComboBox1 As ctrlParameterComboBox

    Private WithEvents _ctrlChannelListBox As ListView
    Private WithEvents _ctrlParameterListBox As ListView

    ''' <summary>
    ''' Mutes the list view SelectedIndexChanged handlers while setDirectly selects items in code;
    ''' the combo boxes use their own DisableEvents flag instead.
    ''' </summary>
    Private _disableEvents As Boolean

    ''' <summary>
    ''' Builds empty combo boxes that fill their cells; no machine is given, so _machine stays
    ''' Nothing and _channels stays empty.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        _ctrlChannelComboBox1 = New ctrlChannelComboBox()
        _ctrlChannelComboBox1.Parent = TableLayoutPanel1
        _ctrlChannelComboBox1.Dock = System.Windows.Forms.DockStyle.Fill

        _ctrlParameterComboBox1 = New ctrlParameterComboBox()
        _ctrlParameterComboBox1.Parent = TableLayoutPanel1
        _ctrlParameterComboBox1.Dock = System.Windows.Forms.DockStyle.Fill
    End Sub

    ''' <summary>
    ''' The mode chosen here decides which pair of controls exists, and every later member branches
    ''' on _mode to pick that pair.
    ''' </summary>
    Public Sub New(machine As CytoSettings.SolraVikSetting, mode As channelParameterSelectorMode)
        ' This call is required by the designer.
        InitializeComponent()

        _mode = mode
        _channels = machine.ChannelList
        _machine = machine

        If mode = channelParameterSelectorMode.dropdowns Then
            generateAndFillComboBoxes(machine)
        Else
            generateListboxes()
            fillListboxes(machine)
        End If
    End Sub

    ''' <summary>
    ''' A new SingleAxis is built on each read from the current selection, so check isComplete
    ''' first; in list mode an empty selection fails on SelectedItems(0).
    ''' </summary>
    Public ReadOnly Property Axis() As Data.Analysis.SingleAxis
        Get
            Return New Data.Analysis.SingleAxis(selectedChannel, selectedParameter, _machine)
        End Get
    End Property

    Private Sub generateListboxes()
        _ctrlChannelListBox = New ListView()
        _ctrlChannelListBox.MultiSelect = False
        _ctrlChannelListBox.View = View.List
        _ctrlChannelListBox.Parent = TableLayoutPanel1
        _ctrlChannelListBox.Anchor = AnchorStyles.Left
        ' HideSelection False keeps the chosen item highlighted after focus moves elsewhere.
        _ctrlChannelListBox.HideSelection = False
        _ctrlChannelListBox.Dock = DockStyle.Fill
        _disableEvents = False
        Me.Dock = DockStyle.Fill

        _ctrlParameterListBox = New ListView()
        _ctrlParameterListBox.MultiSelect = False
        _ctrlParameterListBox.View = View.List
        _ctrlParameterListBox.Parent = TableLayoutPanel1
        _ctrlParameterListBox.Anchor = AnchorStyles.Left
        _ctrlParameterListBox.HideSelection = False
        _ctrlParameterListBox.Dock = DockStyle.Fill
        _disableEvents = False
    End Sub

    Private Sub fillListboxes(ByRef machine As CytoSettings.SolraVikSetting)
        ' Add channels for listbox channel
        For Each channel In machine.ChannelList
            ' Each item's key is channel.ToString(), which setDirectly later uses to find the
            ' item, and its text takes the channel's DefaultColor.
            _ctrlChannelListBox.Items.Add(channel.ToString(), channel.ToString(), 0).ForeColor = channel.DefaultColor
        Next

        ' Add Images for quick view
        Dim lstImages As New ImageList
        lstImages.ImageSize = New Size(14, 14)
        lstImages.ColorDepth = ColorDepth.Depth32Bit

        'Set the index
        lstImages.Images.Add(My.Resources.Len1)         ' 0     'length
        lstImages.Images.Add(My.Resources.Integral)     ' 1     'integral
        lstImages.Images.Add(My.Resources.Maximum)      ' 2     'max
        lstImages.Images.Add(My.Resources.Avg)          ' 3     'avg
        lstImages.Images.Add(My.Resources.Inertia)      ' 4     'inertia
        lstImages.Images.Add(My.Resources.CG)           ' 5     'center of gravity
        lstImages.Images.Add(My.Resources.FillF)        ' 6     'fill factor
        lstImages.Images.Add(My.Resources.Asym)         ' 7     'asymmetry
        lstImages.Images.Add(My.Resources.Cells)        ' 8     'cell pulses
        lstImages.Images.Add(My.Resources.SampleLength) ' 9     'sample length
        lstImages.Images.Add(My.Resources.k_timer_icon) ' 10     'time
        lstImages.Images.Add(My.Resources.First)        ' 11     'first
        lstImages.Images.Add(My.Resources.Last)         ' 12     'last
        lstImages.Images.Add(My.Resources.Minimum)      ' 13     'min
        lstImages.Images.Add(My.Resources.CovSWS)       ' 14     'covariance
        _ctrlParameterListBox.SmallImageList = lstImages
        ' changeMode disposes the list views, and this handler frees the image list along with
        ' them.
        AddHandler _ctrlParameterListBox.Disposed, Sub(s, e) lstImages.Dispose()

        ' Counts up with the loop, so parameter 0 gets image 0, parameter 2 gets image 2
        ' (Maximum), and so on.
        Dim imageCount As Integer = 0
        ' Add channels for listbox parameters
        For Each parameter In ChannelData.ParameterNames
            _ctrlParameterListBox.Items.Add(parameter).ImageIndex = imageCount
            imageCount += 1
        Next
    End Sub

    Private Sub generateAndFillComboBoxes(ByRef machine As CytoSettings.SolraVikSetting)
        _ctrlChannelComboBox1 = New ctrlChannelComboBox(machine.ChannelList)
        _ctrlChannelComboBox1.Parent = TableLayoutPanel1
        ' Gives each control an equal share of the panel width less 4 pixels; for example 401 wide
        ' over 2 columns is 200.5 - 4 = 196.5, which rounds to 196 when stored as an Integer.
        _ctrlChannelComboBox1.Width = TableLayoutPanel1.Width / TableLayoutPanel1.ColumnCount - 4
        _ctrlChannelComboBox1.Anchor = AnchorStyles.Left

        _ctrlParameterComboBox1 = New ctrlParameterComboBox()
        _ctrlParameterComboBox1.Parent = TableLayoutPanel1
        _ctrlParameterComboBox1.Width = TableLayoutPanel1.Width / TableLayoutPanel1.ColumnCount - 4
        _ctrlParameterComboBox1.Anchor = AnchorStyles.Left
    End Sub

    ''' <summary>
    ''' Both controls are switched back on after selecting, so only the user's own later changes
    ''' raise NewChannel or NewParameter.
    ''' </summary>
    Public Sub setDirectly(def As Data.Analysis.SingleAxis)
        If _mode = channelParameterSelectorMode.dropdowns Then
            _ctrlChannelComboBox1.DisableEvents = True
            _ctrlParameterComboBox1.DisableEvents = True

            _ctrlChannelComboBox1.SelectedIndex = _ctrlChannelComboBox1.getItemIndex(def.Channel.ToString())
            ' The parameter's enum value is used directly as the list position, which holds only
            ' while the combo order matches the enum order.
            _ctrlParameterComboBox1.SelectedIndex = def.Parameter

            _ctrlChannelComboBox1.DisableEvents = False
            _ctrlParameterComboBox1.DisableEvents = False
        Else
            _disableEvents = True
            ' Finds the channel item by the key set in fillListboxes, so it relies on ToString
            ' giving the same text for the same channel.
            _ctrlChannelListBox.Items(def.Channel.ToString()).Selected = True
            _ctrlParameterListBox.Items(def.Parameter).Selected = True
            _disableEvents = False
        End If
    End Sub

    ''' <summary>
    ''' Passes the combo box's choice straight on to the control's own listeners.
    ''' </summary>
    Private Sub _ctrlParameterComboBox1_NewValue(ByRef parameter As ChannelData.ParameterSelector) Handles _ctrlParameterComboBox1.NewValue
        RaiseEvent NewParameter(parameter)
    End Sub

    Private Sub _ctrlChannelComboBox1_ChannelSelected(ByRef channel As CytoSettings.ChannelWrapper) Handles _ctrlChannelComboBox1.ChannelSelected
        RaiseEvent NewChannel(channel)
    End Sub

    Public ReadOnly Property isComplete As Boolean
        Get
            If _mode = channelParameterSelectorMode.dropdowns Then
                If Not (_ctrlChannelComboBox1.SelectedIndex = -1 OrElse _ctrlParameterComboBox1.SelectedIndex = -1) Then
                    Return True
                End If
            Else
                ' Reading Handle forces the window handle to exist before selection counts are
                ' read; the FromHandle result itself is discarded.
                If Not _ctrlChannelListBox.IsHandleCreated Then _ctrlChannelListBox.FromHandle(_ctrlChannelListBox.Handle)
                If Not _ctrlParameterListBox.IsHandleCreated Then _ctrlParameterListBox.FromHandle(_ctrlParameterListBox.Handle)
                If _ctrlChannelListBox.SelectedItems.Count > 0 AndAlso _ctrlParameterListBox.SelectedItems.Count > 0 Then
                    Return True
                End If
            End If

            Return False
        End Get
    End Property

    Public ReadOnly Property selectedParameter As SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector
        Get
            If _mode = channelParameterSelectorMode.dropdowns Then
                Return _ctrlParameterComboBox1.selectedParameter
            Else
                ' The parameter is found from the item's text, not its position, so a renamed
                ' entry in ParameterNames changes what is returned.
                Return SolraVik.Data.ParticleHandling.Channel.ChannelData.getParameterFromName(_ctrlParameterListBox.SelectedItems(0).Text)
            End If
        End Get
    End Property

    Public ReadOnly Property selectedChannel As SolraVik.CytoSettings.ChannelWrapper
        Get
            If _mode = channelParameterSelectorMode.dropdowns Then
                Return _ctrlChannelComboBox1.selectedChannel
            Else
                ' Depends on the list view items being added in _channels order; e.g. the third
                ' row maps to _channels(2).
                Return _channels.Item(_ctrlChannelListBox.SelectedIndices(0))
            End If
        End Get
    End Property

    Private Sub _ctrlChannelListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _ctrlChannelListBox.SelectedIndexChanged
        ' ListView raises this event when the old item is deselected as well as when the new one
        ' is selected, so the empty-selection call is skipped.
        If _ctrlChannelListBox.SelectedIndices.Count > 0 AndAlso _disableEvents = False Then
            RaiseEvent NewChannel(_channels.Item(_ctrlChannelListBox.SelectedIndices(0)))
        End If
    End Sub

    Private Sub _ctrlParameterListBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _ctrlParameterListBox.SelectedIndexChanged
        If _ctrlParameterListBox.SelectedIndices.Count > 0 AndAlso _disableEvents = False Then
            ' Like selectedParameter, the value is found by item text, so events and property
            ' reads give the same result.
            RaiseEvent NewParameter(SolraVik.Data.ParticleHandling.Channel.ChannelData.getParameterFromName(_ctrlParameterListBox.SelectedItems(0).Text))
        End If
    End Sub

    ''' <summary>
    ''' Expects the pair for the current mode to exist already, because the selection is copied from
    ''' it before it is disposed.
    ''' </summary>
    Public Sub changeMode(mode As channelParameterSelectorMode)
        _mode = mode
        If mode = channelParameterSelectorMode.dropdowns Then
            generateAndFillComboBoxes(_machine)
            If _ctrlChannelListBox.SelectedIndices.Count > 0 Then
                ' The combo box is filled from the same machine ChannelList, so the list view
                ' index selects the same channel.
                _ctrlChannelComboBox1.SelectedIndex = _ctrlChannelListBox.SelectedIndices(0)
            End If
            If _ctrlParameterListBox.SelectedItems.Count > 0 Then
                _ctrlParameterComboBox1.SelectedIndex = _ctrlParameterListBox.SelectedItems(0).Index
            End If
            _ctrlChannelListBox.Visible = False
            _ctrlParameterListBox.Visible = False
            ' Disposing the parameter list view also disposes its image list through the handler
            ' added in fillListboxes.
            _ctrlChannelListBox.Dispose()
            _ctrlParameterListBox.Dispose()
        Else
            generateListboxes()
            fillListboxes(_machine)
            ' -1 means nothing is chosen, in which case the new list view starts with no
            ' selection.
            If _ctrlChannelComboBox1.SelectedIndex <> -1 Then
                _ctrlChannelListBox.Items.Item(_ctrlChannelComboBox1.SelectedIndex).Selected = True
            End If
            If _ctrlParameterComboBox1.SelectedIndex <> -1 Then
                _ctrlParameterListBox.Items.Item(_ctrlParameterComboBox1.SelectedIndex).Selected = True
            End If
            ' The old combo boxes are hidden before disposal; the fields still point to the
            ' disposed controls until the next switch replaces them.
            _ctrlChannelComboBox1.Visible = False
            _ctrlParameterComboBox1.Visible = False
            _ctrlChannelComboBox1.Dispose()
            _ctrlParameterComboBox1.Dispose()
        End If
    End Sub


End Class
End Namespace
