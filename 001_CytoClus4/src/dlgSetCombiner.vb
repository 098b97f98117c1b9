' Lets the user pick sets in two read-only set lists and combine them by OR, AND or NOT into one
' new set. Selection changes in either list and radio-button changes all lead to updatePreview,
' which rebuilds _newSet from the two chosen collections and the current mode, then shows its
' colour and name. The result controls and the OK button stay disabled until both sides hold at
' least one non-gate set. On OK the typed name is checked against existing set names and written
' to the new set, which the caller reads through NewSet.
Imports SolraVik.CFile
Imports SolraVik.Data.Analysis
Imports SolraVik.Data

Public Class dlgSetCombiner
    Private WithEvents _setList1 As ctrlReadonlySetslist
    Private WithEvents _setList2 As ctrlReadonlySetslist
    Private _sets As SetsList
    ''' <summary>
    ''' Becomes True once the user types a letter or digit in tbName; from then on, rebuilds of the
    ''' set keep tbName.Text instead of the generated name.
    ''' </summary>
    Private _customName As Boolean = False

    ' Sets that are chosen by the user
    Private _setsCollection1 As New List(Of CytoSet)
    Private _setsCollection2 As New List(Of CytoSet)

    ' Selected combination mode:OR AND NOT
    Private _mode As SetsCombinationType

    ''' <summary>
    ''' Raised with a clone named "Preview set", so the dialog's own set keeps its name.
    ''' </summary>
    Public Event requestPreview(ByVal newset As CytoSet)

    Public Sub New(ByVal workspace As WorkspaceController)
        InitializeComponent()

        ' Copy the list of sets
        _sets = workspace.Sets

        ' Initialize 'set1'-listview:
        _setList1 = New ctrlReadonlySetslist(workspace)
        _setList1.tgvSets.ClearSelection()
        _setList1.tgvSets.MultiSelect = True
        grpSet1.Controls.Add(_setList1)
        _setList1.Dock = DockStyle.Fill
        ' Initialize 'set2'-listview:
        _setList2 = New ctrlReadonlySetslist(workspace)
        _setList2.tgvSets.ClearSelection()
        _setList2.tgvSets.MultiSelect = True
        grpSet2.Controls.Add(_setList2)
        _setList2.Dock = DockStyle.Fill
        ' updatePreview reads this button's Tag to build AND/NOT names, so it must be set before
        ' any selection event can arrive.
        _checkedRB = rbOr
        ' Set 'Or' as default mode
        _mode = SetsCombinationType.Plus

        ' Set event handlers for events:
        AddHandler _setList1.requestSetSelected, AddressOf set1Changed
        AddHandler _setList2.requestSetSelected, AddressOf set2Changed
        ' CheckedChanged fires on the button being unchecked as well as the one being checked, so
        ' one click can run updatePreview twice; only the checked button changes the mode.
        AddHandler rbAnd.CheckedChanged, AddressOf combineModeChanged
        AddHandler rbOr.CheckedChanged, AddressOf combineModeChanged
        AddHandler rbNot.CheckedChanged, AddressOf combineModeChanged

        ' Disable everything except setLists and OK/Cancel buttons
        Dim control As Control
        ' These stay disabled until updatePreview finds a set on both sides.
        For Each control In grpResult.Controls
            control.Enabled = False
        Next
        '...until set is selected:
        OK_Button.Enabled = False

    End Sub

    Private Sub dlgSetCombiner_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        _setList1.ResizeColumns()
        _setList2.ResizeColumns()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Check if set name already exists:
        Dim i As Integer
        ' Exact, case-sensitive comparison against every existing set; on a match the dialog stays
        ' open and the name is not applied.
        For i = 0 To _sets.Count - 1
            If _sets(i).Name = tbName.Text Then
                MsgBox("The set name already exists. Please choose another name.")
                Exit Sub
            End If
        Next

        ' Update the new set's name
        _newSet.Name = tbName.Text
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub combineModeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim rb As RadioButton = TryCast(sender, RadioButton)
        If rb IsNot Nothing Then
            If rb.Checked Then
                _checkedRB = rb
                ' A Tag other than these three leaves _mode unchanged but still refreshes the
                ' preview.
                Select Case CStr(rb.Tag)
                    Case "And"
                        _mode = SetsCombinationType.Intersection
                    Case "Or"
                        _mode = SetsCombinationType.Plus
                    Case "Not"
                        _mode = SetsCombinationType.Minus
                End Select
            End If
            updatePreview()
        End If
    End Sub

    Private Sub set1Changed(ByVal setId As Integer)
        ' The whole selection is re-read on each change, so setId itself is not used.
        _setsCollection1 = GetSets(_setList1.tgvSets)
        updatePreview()
    End Sub
    Private Sub set2Changed(ByVal setId As Integer)
        _setsCollection2 = GetSets(_setList2.tgvSets)
        updatePreview()
    End Sub

    Private Function GetSets(ByVal tgvSets As AdvancedDataGridView.TreeGridView) As List(Of CytoSet)

        Dim combinedSets As New List(Of CytoSet)

        ' Add from selection:
        Dim row As System.Windows.Forms.DataGridViewRow
        ' Column 0 holds the set id. Gate parent sets are skipped, so a selection made only of
        ' gate sets gives an empty list and keeps the result disabled.
        For Each row In tgvSets.SelectedRows
            ' Add set to new set
            Dim set2add As CytoSet = _sets.FindSetById(CInt(row.Cells.Item(0).Value))
            ' Exclude gate sets:
            If set2add.type <> cytoSetType.GateParentSet Then
                combinedSets.Add(set2add)
            End If
        Next 'row

        GetSets = combinedSets
    End Function


    ' Make one set from set or list of sets
    Private Function GetOneSideSet(ByVal coll As List(Of CytoSet)) As CytoSet
        ' With three selected sets this returns a new OrSet over them; with one it returns that
        ' set itself. updatePreview calls this only when the list is non-empty, so coll(0) exists.
        If coll.Count > 1 Then
            GetOneSideSet = New OrSet(coll, True)
        Else
            GetOneSideSet = coll(0)
        End If
    End Function

    Private Function CombinedSetName(ByVal set1 As CytoSet, ByVal operationTag As String, ByVal set2 As CytoSet) As String
        Dim name1 = set1.Name
        Dim name2 = set2.Name
        ' With sets named "A" and "B" and the tag "And", the result is "A And B"; the radio
        ' button's Tag is used, not the enum.
        CombinedSetName = name1 + " " + operationTag + " " + name2
    End Function

    Private _checkedRB As RadioButton
    Private Sub updatePreview()

        ' No result is built until both sides hold at least one set; otherwise the result
        ' controls and the OK button are disabled.
        If _setsCollection1.Count > 0 AndAlso _setsCollection2.Count > 0 Then
            ' Combine the two sets in preview:

            ' Determine:
            '  a) which set is to be processed with highest priority and
            '  b) combination method (AND, OR, NOT)
            Dim mode As String = CStr(_checkedRB.Tag)

            If _mode = SetsCombinationType.Plus Then
                ' Union drops duplicates, so a set chosen on both sides appears once. In OR mode
                ' both sides are flattened into a single OrSet instead of being combined side
                ' against side.
                Dim setnameCollection As List(Of CytoSet) = _setsCollection1.Union(_setsCollection2).ToList
                Dim name As String = OrSet.GenerateName(setnameCollection)
                ' The first build takes the next default colour. Later rebuilds reuse the previous
                ' colour, so a colour picked through pnlColor survives changes of mode or
                ' selection.
                If _newSet Is Nothing Then ' new set?
                    _newSet = New OrSet(name, CytoSetDefaultColors.getNextColor, setnameCollection, False)
                Else
                    ' Copy existing settings
                    _newSet = New OrSet(If(_customName, tbName.Text, name),
                                         _newSet.colorOfSet,
                                         setnameCollection, False)
                End If
            Else
                ' For AND and NOT, each side is first reduced to one set. The first list is always
                ' passed as the first operand, so for Minus the order of the two lists matters.
                Dim oneSide1 = GetOneSideSet(_setsCollection1)
                Dim oneSide2 = GetOneSideSet(_setsCollection2)
                Dim sname As String = CombinedSetName(oneSide1, mode, oneSide2)
                If _newSet Is Nothing Then ' new set?
                    _newSet = New combinedSet(sname, CytoSetDefaultColors.getNextColor, oneSide1, oneSide2, _mode)
                Else
                    ' Copy existing settings
                    _newSet = New combinedSet(If(_customName, tbName.Text, sname),
                                              _newSet.colorOfSet,
                                              oneSide1,
                                              oneSide2,
                                              _mode)
                End If
            End If


            ' Enable all
            If _newSet IsNot Nothing Then
                Dim control As Control
                For Each control In grpResult.Controls
                    control.Enabled = True
                Next
            End If

            ' This writes the name into tbName from code, which raises no KeyPress, so _customName
            ' is left as it was.
            displaySetInPreview(_newSet)

            ' Enable 'OK'-button:
            OK_Button.Enabled = True

        Else
            Dim control As Control
            For Each control In grpResult.Controls
                control.Enabled = False
            Next
            OK_Button.Enabled = False
        End If

    End Sub
    Private _newSet As CytoSet
    Public ReadOnly Property NewSet() As CytoSet
        Get
            Return _newSet
        End Get
    End Property

    Private Sub displaySetInPreview(ByVal selSet As CytoSet)
        pnlColor.BackColor = selSet.colorOfSet
        tbName.Text = selSet.Name
    End Sub
    Private Sub pnlColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlColor.Click
        ' Only a left click opens the colour picker.
        If CType(e, MouseEventArgs).Button = MouseButtons.Left Then
            ' Display color picker:
            Dim objPicker As New dlgColorPicker
            If (objPicker.ShowDialog = Windows.Forms.DialogResult.OK) Then
                ' The colour is stored on the current _newSet itself, and the next rebuild copies
                ' it from there.
                _newSet.colorOfSet = objPicker.Color
                pnlColor.BackColor = _newSet.colorOfSet
            End If
        End If
    End Sub

    Private Sub tbName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbName.KeyPress
        ' Only letters and digits mark the name as custom; backspace or deleting text does not.
        If Char.IsLetterOrDigit(e.KeyChar) Then
            _customName = True
        End If
    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        ' Cloning keeps the renaming to "Preview set" off the set that OK returns.
        Dim previewSet As CytoSet = NewSet.Clone()
        previewSet.Name = "Preview set"
        RaiseEvent requestPreview(previewSet)
    End Sub
End Class
