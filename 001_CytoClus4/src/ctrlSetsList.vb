' A user control that shows a workspace's sets as a tree grid with four columns (id, color,
' visible, name) and passes the user's edits on to a WorkspaceController. updateSets rebuilds the
' whole tree from the controller's Sets and SelectedSet, recomputes which buttons are enabled and
' resizes the columns. The lighter refreshes (colors, names, visibility) walk the existing nodes
' and look each set up again by the list id in column 0. Toolbar, context-menu and grid handlers
' call the controller first and then refresh the grid. The disableEvents flag is raised around
' changes the code makes itself, so CellValueChanged and the exclusive-sets checkbox do not send
' them back to the controller.
Imports System.Drawing
Imports SolraVik.Data.Analysis
Imports SolraVik
Imports AdvancedDataGridView

Public Class ctrlSetsList

    ''' <summary>
    ''' WithEvents lets updateSets, through its Handles clause, run whenever this controller raises
    ''' UpdateSets, in addition to the explicit calls after each user action.
    ''' </summary>
    Private WithEvents _wsc As WorkspaceController

    ' Format of the informations shown in the TreeGridView is organized
    '  id  |  color  |  visible  |  name

    Public Const SetListIdColumnIdx As Integer = 0
    ''' <summary>
    ''' Indices into each row's Cells; AddTopLevelNode and AddChildNode build every row in this same
    ''' order, with the color cell left empty and shown only through its background.
    ''' </summary>
    Protected Const SetColorColumnIdx As Integer = 1
    Protected Const SetVisibleColumnIdx As Integer = 2
    Protected Const SetTreeColumnIdx As Integer = 3

    ' Some Fonts used
    Private _boldFont As Font
    ''' <summary>
    ''' Both fonts are derived once from the grid's default cell font: bold marks top-level sets and
    ''' italic marks child sets.
    ''' </summary>
    Private _italicFont As Font

    ''' <summary>
    ''' Starts True so that grid changes made during construction are ignored; CellValueChanged and
    ''' the exclusive-sets checkbox handler act only while it is False.
    ''' </summary>
    Private disableEvents As Boolean = True
    ''' <summary>
    ''' Read only inside LoadSetsIntoTgv, so a change through the property shows only after the next
    ''' updateSets.
    ''' </summary>
    Private _hideUnassignedParticleSet As Boolean = False
    Private _removeChildSets As Boolean = False

    ''' <summary>
    ''' Without a controller the control stays disabled with an empty grid until Initialize or the
    ''' other constructor supplies one.
    ''' </summary>
    Sub New()
        InitializeComponent()

        ' Disable also clears the rows, so the grid starts empty.
        Disable()

        tgvSets.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.[True]

        _boldFont = New Font(tgvSets.DefaultCellStyle.Font, FontStyle.Bold)
        _italicFont = New Font(tgvSets.DefaultCellStyle.Font, FontStyle.Italic)
        ' The order in which images are added fixes the indices that getTypeImageIdx returns.
        tgvSets.ImageList = CreateImageList()

        AddCropResultSetsToolStripMenuItem.Visible = False
        disableEvents = False
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor, which leaves the control disabled, then re-enables
    ''' it and loads the sets from the given controller.
    ''' </summary>
    Sub New(w As WorkspaceController)
        Me.New()

        _wsc = w

        Enable()
        updateSets()
        disableEvents = False
    End Sub

    ''' <summary>
    ''' Unlike ChangeWorkspace, this enables the controls and reloads the tree right away.
    ''' </summary>
    Public Sub Initialize(w As WorkspaceController)
        _wsc = w
        Enable()

        Me.AutoScroll = True

        updateSets()
    End Sub

    Public Sub SetsList_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeColumns()
    End Sub

    ''' <summary>
    ''' Works in two passes: AllCells with the last visible column on Fill, so content sets the
    ''' widths and the last column takes the remaining space. Then every visible column is switched
    ''' to None with its computed width kept, so later content changes do not resize it.
    ''' </summary>
    Public Sub ResizeColumns()

        Dim LastVisible As Integer = -1

        ' Set everything to have the AllCells mode but make
        ' sure to record the last visible Column in the process
        For iCol As Integer = 0 To tgvSets.Columns.Count - 1
            Dim oCol As DataGridViewColumn = tgvSets.Columns(iCol)
            If oCol.Visible Then
                LastVisible = iCol
                oCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
        Next

        ' Does the last visible row exist?
        If LastVisible > 0 Then
            ' Skipped when no column is visible (-1) or only column 0 is, so in that case no
            ' column fills the remaining width.
            tgvSets.Columns(LastVisible).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End If

        ' Set all columns to NONE and preserve their widths
        For iCol As Integer = 0 To tgvSets.Columns.Count - 1
            Dim oCol As DataGridViewColumn = tgvSets.Columns(iCol)
            If oCol.Visible Then
                Dim newWidth As Integer = oCol.Width
                oCol.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                ' This line should be unnecessary
                ' but reestablishes WHICH column 
                ' should be allowed to be stretched
                oCol.Width = newWidth
            End If
        Next
    End Sub

    ''' <summary>
    ''' Resulting indices: 0 gate, 1 index, 2 camera, 3 funnel, 4 AND, 5 OR, 6 NOT.
    ''' </summary>
    Private Function CreateImageList() As ImageList
        Dim imgList As New ImageList
        imgList.Images.Add(My.Resources.gateBased)
        imgList.Images.Add(My.Resources.indexBased)
        imgList.Images.Add(My.Resources.camera)
        imgList.Images.Add(My.Resources.funnel)
        imgList.Images.Add(My.Resources.combine_AND_blue)
        imgList.Images.Add(My.Resources.combine_OR_blue)
        imgList.Images.Add(My.Resources.combine_NOT_blue)

        Return imgList
    End Function

    ''' <summary>
    ''' Maps a set type to an index in the image list built by CreateImageList. For example, a
    ''' combinedSet with GateCombination And gives 4 (the AND icon), and an "all" set shares icon 1
    ''' with index-based sets. Any type or combination not listed throws, which aborts the tree load
    ''' that called it.
    ''' </summary>
    Private Function getTypeImageIdx(selSet As CytoSet) As Integer
        Select Case selSet.type
            Case cytoSetType.GateBasedSet
                Return 0
            Case cytoSetType.IndexBasedSet
                Return 1
            Case cytoSetType.all
                Return 1
            Case cytoSetType.combinedSet
                ' The cast relies on every set of type combinedSet being a combinedSet instance.
                Dim combSet As combinedSet = CType(selSet, combinedSet)
                Select Case combSet.GateCombination
                    Case SetsCombinationType.[Or]
                        Return 5
                    Case SetsCombinationType.[And]
                        Return 4
                    Case SetsCombinationType.[AndNot]
                        Return 6
                    Case Else
                        Throw New Exception(String.Format("Unsupported CytoSet Combination Type: '{0}'", combSet.GateCombination))
                End Select
            Case cytoSetType.ImageFocusSet
                Return 2
            Case cytoSetType.phenotype
                Return 2
            Case cytoSetType.phenotypeImageIndexBasedSet
                Return 2
            Case cytoSetType.remainingParticleSet
                Return 3
            Case cytoSetType.orSet
                Return 5
            Case Else
                Throw New Exception(String.Format("Unsupported CytoSet type: '{0}'", selSet))
        End Select
    End Function

    Private Sub Enable()
        For Each c As Control In Controls
            c.Enabled = True
        Next
    End Sub

    Sub Disable()
        For Each c As Control In Controls
            c.Enabled = False
        Next

        tgvSets.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Only swaps the controller reference; the grid keeps showing the old sets until updateSets is
    ''' called.
    ''' </summary>
    Public Sub ChangeWorkspace(w As WorkspaceController)
        _wsc = w
    End Sub

    ''' <summary>
    ''' Handles a committed rename in the name column; updates made while disableEvents is True, and
    ''' header rows, are ignored.
    ''' </summary>
    Private Sub setsGridView_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles tgvSets.CellValueChanged
        If (Not disableEvents AndAlso e.ColumnIndex = SetTreeColumnIdx AndAlso e.RowIndex >= 0) Then
            Dim newName As String = tgvSets.Rows(e.RowIndex).Cells(SetTreeColumnIdx).Value.ToString()

            ' Check if a set with this name is allready in the given datafile
            For i = 0 To tgvSets.Rows.Count - 1
                If e.RowIndex <> i Then
                    ' The comparison ignores case, so "Gate1" and "gate1" count as duplicates. On
                    ' a clash the cell is set back to the controller's SelectedSet name before
                    ' setSetName below reads it.
                    If String.Compare(tgvSets.Rows(i).Cells(SetTreeColumnIdx).Value.ToString(), newName, True) = 0 Then
                        MessageBox.Show(String.Format("The name '{0}' is allready in use, you cannot use duplicate names for sets.", newName), "Duplicate Name", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        tgvSets.Rows(e.RowIndex).Cells(SetTreeColumnIdx).Value = _wsc.SelectedSet.Name
                    End If
                End If
            Next

            ' Do the actual name change and update the combobox
            _wsc.setSetName(tgvSets.Rows(e.RowIndex).Cells(SetListIdColumnIdx).Value, tgvSets.Rows(e.RowIndex).Cells(SetTreeColumnIdx).Value)
            ' Both refreshes read back from the controller rather than trusting the cell, so the
            ' grid shows whatever name the controller accepted.
            updateSetColors()
            updateSetNames()
        End If
    End Sub

    Private Sub tsbAddSet_click(sender As Object, e As EventArgs) Handles tsbAddSet.Click
        Using New ShowWaitCursor
            _wsc.addNewGateBasedSet()
        End Using
    End Sub

    ''' <summary>
    ''' A click in the visible column toggles that set's visibility, for example a cell holding True
    ''' leads to setSetVisibility(id, False). A click in any other column makes that row's set the
    ''' controller's selected set.
    ''' </summary>
    Private Sub setsGridView_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles tgvSets.CellClick
        If e.RowIndex < 0 Then Return

        Using New ShowWaitCursor
            If e.ColumnIndex = SetVisibleColumnIdx Then
                _wsc.setSetVisibility(tgvSets.Rows(e.RowIndex).Cells(SetListIdColumnIdx).Value, Not CBool(tgvSets.Rows(e.RowIndex).Cells(SetVisibleColumnIdx).Value))
                updateSetVisibles()
            Else
                Dim n As TreeGridNode = tgvSets.Rows(e.RowIndex)
                SelectSet(tgvSets.Rows(e.RowIndex).Cells(SetListIdColumnIdx).Value)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Only starts editing the name cell; the new value is committed and checked by
    ''' setsGridView_CellValueChanged.
    ''' </summary>
    Private Sub tgvSets_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles tgvSets.CellDoubleClick
        If e.ColumnIndex = SetTreeColumnIdx AndAlso e.RowIndex >= 0 Then
            Dim n As TreeGridNode = tgvSets.Rows(e.RowIndex)

            ' Inizialize EditMode ...
            tgvSets.CurrentCell = n.Cells(SetTreeColumnIdx)
            tgvSets.BeginEdit(True)
        End If

    End Sub

    Private Sub ChangeNameOfSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsmChangeNameOfSet.Click, tbsChangeNameOfSet.Click
        If (tgvSets.SelectedRows.Count > 0) Then
            tgvSets.CurrentCell = tgvSets.SelectedRows(0).Cells(SetTreeColumnIdx)
            tgvSets.BeginEdit(True)
        End If

    End Sub

    ''' <summary>
    ''' Acts on the first selected row; UpdateButtonStatus disables the toolbar button when nothing
    ''' is selected or the row is the "all" set.
    ''' </summary>
    Private Sub tsbDeleteSet_Click(sender As Object, e As EventArgs) Handles tsmDeleteSet.Click, tsbDeleteSet.Click
        Using New ShowWaitCursor
            _wsc.deleteSet(tgvSets.SelectedRows(0).Cells(SetListIdColumnIdx).Value)
            updateSets()
        End Using
    End Sub

    Private Sub tsDeleteAll_Click(sender As Object, e As EventArgs) Handles tsbDeleteAllSets.Click
        ' DefaultButton2 makes No the default, so pressing Enter does not delete.
        If MsgBox("Are you sure you want to delete all sets?", MsgBoxStyle.Critical + MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Warning!") = MsgBoxResult.Yes Then
            Using New ShowWaitCursor
                _wsc.deleteAllSets()
                updateSets()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The chosen color goes to the first selected row's set, and the tree is then rebuilt so the
    ''' color cells pick it up.
    ''' </summary>
    Private Sub ChangeColorOfSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles tsmChangeColorOfSet.Click, tsbChangeColorOfSet.Click
        Using colorPicker As New dlgColorPicker
            If colorPicker.ShowDialog = DialogResult.OK Then
                Using New ShowWaitCursor
                    _wsc.setSetColor(tgvSets.SelectedRows(0).Cells(SetListIdColumnIdx).Value, colorPicker.Color)
                    updateSets()
                End Using
            End If
        End Using
    End Sub

    Private Sub tsbAddCombinedSet_Click(sender As Object, e As EventArgs) Handles tsbAddCombinedSet.Click
        Using New ShowWaitCursor
            _wsc.addCombinedSet()
            updateSets()
        End Using
    End Sub

    ''' <summary>
    ''' Builds a unique name for the copy. The count covers every set whose name contains the
    ''' original name and, in lower case, "(copy". Example: for "Gate A" with no copies the first
    ''' try is "Gate A (Copy)". With "Gate A (Copy)" already present the count is 1, giving "Gate A
    ''' (Copy 1)". If that name is taken too, the loop moves on to 2, 3 and so on.
    ''' </summary>
    Private Sub tsmDuplicateSet_Click(sender As Object, e As EventArgs) Handles tsmDuplicateSet.Click, tsbDuplicateSet.Click
        Using New ShowWaitCursor
            Dim orgSetListId As Integer = tgvSets.SelectedRows(0).Cells(SetListIdColumnIdx).Value
            Dim orgSetName As String = _wsc.Sets.FindSetById(orgSetListId).Name

            ' Search if a copy has allready been created
            Dim numDuplicates As Integer = 0
            For iDuplicate As Integer = 0 To _wsc.Sets.Count() - 1
                If (_wsc.Sets(iDuplicate).Name.Contains(orgSetName) And _wsc.Sets(iDuplicate).Name.ToLower.Contains("(copy")) Then
                    numDuplicates += 1
                End If
            Next

            Dim newSetName As String = If(numDuplicates > 0, orgSetName & " (Copy " & numDuplicates & ")", orgSetName & " (Copy)")
            ' Skip numbers whose name is already taken by another set.
            While SetNameExists(newSetName)
                numDuplicates += 1
                newSetName = orgSetName & " (Copy " & numDuplicates & ")"
            End While
            _wsc.addDuplicateSet(newSetName, CytoSetDefaultColors.getNextColor(), orgSetListId)

            updateSets()
        End Using
    End Sub

    ''' <summary>
    ''' Case-insensitive, matching the duplicate check used when renaming.
    ''' </summary>
    Private Function SetNameExists(name As String) As Boolean
        For iSet As Integer = 0 To _wsc.Sets.Count - 1
            If String.Compare(_wsc.Sets(iSet).Name, name, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Enables every selection-dependent button first and then switches off what the selected row
    ''' does not allow. It is called only from updateSets and SelectSet, both of which hold
    ''' disableEvents True, so setting the checkbox at the end does not reach the controller.
    ''' </summary>
    Private Sub UpdateButtonStatus()
        tsbDeleteSet.Enabled = True
        tsbDuplicateSet.Enabled = True
        tbsChangeNameOfSet.Enabled = True
        tsbChangeColorOfSet.Enabled = True
        tsb1MakeIIFfile.Enabled = True

        ' We here check if the combobox does have any selected index!
        If (tgvSets.SelectedRows.Count = 0) Then
            btnMoveSetUp.Enabled = False
            btnMoveSetDown.Enabled = False
            tsbDeleteSet.Enabled = False
            tsbDuplicateSet.Enabled = False
            tbsChangeNameOfSet.Enabled = False
            tsbChangeColorOfSet.Enabled = False
            tsb1MakeIIFfile.Enabled = False
        Else
            Dim n As TreeGridNode = tgvSets.SelectedRows(0)
            ' Top-level nodes have Level 1, so anything deeper is a component shown under a
            ' combined or OR set.
            If n.Level > 1 Then
                ' Generally the "up" and "down" buttons are disabled for subsets
                btnMoveSetUp.Enabled = False
                btnMoveSetDown.Enabled = False
                tsb1MakeIIFfile.Enabled = False
            Else
                ' Special case to enable or disable the "all particles" state
                Dim selSet As CytoSet = _wsc.Sets.FindSetById(n.Cells(SetListIdColumnIdx).Value)

                Select Case selSet.type
                    ' The "all" set and the unassigned (remaining) set cannot be moved,
                    ' duplicated, renamed or exported. Only "all" also loses Delete.
                    Case cytoSetType.remainingParticleSet, cytoSetType.all
                        ' Disable up and down for "all" sets
                        btnMoveSetUp.Enabled = False
                        btnMoveSetDown.Enabled = False

                        ' Disable "Dupicate" and "Change name" option for "all" set
                        tsbDuplicateSet.Enabled = False
                        tbsChangeNameOfSet.Enabled = False

                        tsb1MakeIIFfile.Enabled = False

                        If selSet.type = cytoSetType.all Then
                            ' Also disable "Delete" option for "all" set
                            tsbDeleteSet.Enabled = False
                        End If

                        ' Disable "Change Color" option for everything except "remaining" sets or ImageBased sets :)
                        If selSet.type <> cytoSetType.remainingParticleSet And selSet.type <> cytoSetType.ImageFocusSet Then
                            tsbChangeColorOfSet.Enabled = False
                        End If

                    Case Else
                        ' Enable or disable "down" state
                        Dim index As Integer = tgvSets.Nodes.IndexOf(n)
                        btnMoveSetUp.Enabled = (index > 1)
                        If (index < tgvSets.Nodes.Count - 2) Then
                            ' This set really is in the middle
                            btnMoveSetDown.Enabled = True
                        ElseIf (index = tgvSets.Nodes.Count - 2) Then
                            ' The final set is "unnassigned"
                            Dim SetAfter As CytoSet = _wsc.Sets.FindSetById(tgvSets.Nodes(tgvSets.Nodes.Count - 1).Cells(SetListIdColumnIdx).Value)
                            btnMoveSetDown.Enabled = (SetAfter.type <> cytoSetType.remainingParticleSet)
                        Else
                            ' This is definitly the last set
                            btnMoveSetDown.Enabled = False
                        End If
                End Select
            End If
        End If

        ' A combined set needs at least two sets to combine.
        tsbAddCombinedSet.Enabled = (_wsc.Sets.Count >= 2)
        AddImageSetToolStripMenuItem.Enabled = True
        tsbAddUnassignedSet.Enabled = True

        ' Adding an image set is blocked while a set of type ImageFocusSet exists that is not an
        ' ImageFocusSet instance. Adding an unassigned set is blocked once one exists.
        For iSet As Integer = 0 To _wsc.Sets.Count - 1
            Dim oSet As CytoSet = _wsc.Sets(iSet)
            If oSet.type = cytoSetType.ImageFocusSet AndAlso Not (TypeOf oSet Is ImageFocusSet) Then
                AddImageSetToolStripMenuItem.Enabled = False
            End If
            If oSet.type = cytoSetType.remainingParticleSet Then
                tsbAddUnassignedSet.Enabled = False
            End If
        Next

        ' Select the current ExclusiveSet status
        cbSetsListExclusiveSets.Checked = _wsc.Sets.ExclusiveSets
    End Sub

    ''' <summary>
    ''' The color and visible cells carry the set's color as both normal and selection background,
    ''' so the color stays visible while the row is selected.
    ''' </summary>
    Private Function AddTopLevelNode(s As CytoSet) As TreeGridNode
        Dim n As TreeGridNode = tgvSets.Nodes.Add(New Object() {s.ListID, Nothing, s.Visible, s.Name})
        n.ImageIndex = getTypeImageIdx(s)

        ' Make it Bold
        n.Cells(SetTreeColumnIdx).Style.Font = _boldFont

        ' Copy the color of the set to the SetImage
        n.Cells(SetColorColumnIdx).Style.BackColor = s.colorOfSet
        n.Cells(SetColorColumnIdx).Style.SelectionBackColor = s.colorOfSet
        n.Cells(SetVisibleColumnIdx).Style.BackColor = s.colorOfSet
        n.Cells(SetVisibleColumnIdx).Style.SelectionBackColor = s.colorOfSet
        Return n
    End Function

    ''' <summary>
    ''' Child rows also store their set's ListID in column 0, which lets the name and visibility
    ''' refreshes find their sets. They get a grey background instead of the set color.
    ''' </summary>
    Private Function AddChildNode(parent As TreeGridNode, s As CytoSet) As TreeGridNode
        Dim n As TreeGridNode = parent.Nodes.Add(New Object() {s.ListID, Nothing, s.Visible, s.Name})
        n.ImageIndex = getTypeImageIdx(s)

        ' Make the Font Italic
        n.DefaultCellStyle.Font = _italicFont

        ' Give the background a light grey color
        n.DefaultCellStyle.BackColor = Color.LightGray
        n.Cells(SetColorColumnIdx).Style.SelectionBackColor = Color.LightGray
        Return n
    End Function

    ''' <summary>
    ''' Recursion mirrors the set structure. A combined set gets two children (Set1 then Set2), an
    ''' OR set gets one child per member, and each child is expanded the same way. Nested
    ''' combinations therefore give deeper levels, and other types end the recursion.
    ''' </summary>
    Private Sub AddChildrenForNode(parent As TreeGridNode, s As CytoSet)
        If (s.type = cytoSetType.combinedSet) Then
            ' In case of a combined set, add a child node for each of its sets
            Dim combSet As combinedSet = CType(s, combinedSet)
            Dim n As TreeGridNode = AddChildNode(parent, combSet.Set1)
            AddChildrenForNode(n, combSet.Set1)
            Dim m As TreeGridNode = AddChildNode(parent, combSet.Set2)
            AddChildrenForNode(m, combSet.Set2)
        ElseIf (s.type = cytoSetType.orSet) Then
            ' In case of an OrSet, add a child node for its sets
            Dim setList As List(Of CytoSet) = CType(s, OrSet).SetList
            For Each s In setList
                Dim n As TreeGridNode = AddChildNode(parent, s)
                AddChildrenForNode(n, s)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from _wsc.Sets, not from the sets argument. Sets marked ChildOnly are
    ''' skipped here and appear only under the sets that contain them.
    ''' </summary>
    Private Sub LoadSetsIntoTgv(sets As SetsList, selSet As CytoSet)
        tgvSets.ClearSelection()
        tgvSets.Nodes.Clear()
        For Each s As CytoSet In _wsc.Sets
            If Not _hideUnassignedParticleSet OrElse s.type <> cytoSetType.remainingParticleSet Then
                If Not s.ChildOnly Then
                    Dim n As TreeGridNode = AddTopLevelNode(s)

                    ' Check if this item is the selected index
                    If s Is selSet Then
                        ' Compared by reference, so only the controller's own SelectedSet instance
                        ' is highlighted.
                        n.Selected = True
                    End If

                    'remaining set is read only because it gets updated automatically and can only set in the setlist once 
                    If s.type = cytoSetType.remainingParticleSet OrElse s.type = cytoSetType.ImageFocusSet OrElse s.type = cytoSetType.all Then
                        ' Read-only rows block in-grid editing of those sets, including renaming.
                        n.ReadOnly = True
                    End If

                    If Not _removeChildSets Then
                        AddChildrenForNode(n, s)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pre-order, depth-first: the action runs on a node before any of its descendants.
    ''' </summary>
    Private Sub ApplyRecursive(node As TreeGridNode, action As Action(Of TreeGridNode))
        action.Invoke(node)

        For Each child As TreeGridNode In node.Nodes
            ApplyRecursive(child, action)
        Next
    End Sub

    Private Sub ApplyAll(action As Action(Of TreeGridNode))
        For Each node As TreeGridNode In tgvSets.Nodes
            ApplyRecursive(node, action)
        Next
    End Sub

    ''' <summary>
    ''' Only root nodes are visited, which is why updateSetColors leaves the grey child rows
    ''' untouched.
    ''' </summary>
    Private Sub ApplyTopLevel(action As Action(Of TreeGridNode))
        For Each node As TreeGridNode In tgvSets.Nodes
            action.Invoke(node)
        Next
    End Sub

    Private Sub UpdateNodeVisibility(node As TreeGridNode)
        ' Looks the set up by the id stored in column 0, so this works for child rows as well as
        ' top-level rows.
        Dim set_ As CytoSet = _wsc.Sets.FindSetById(node.Cells(SetListIdColumnIdx).Value)
        node.Cells(SetVisibleColumnIdx).Value = set_.Visible
    End Sub

    Private Sub UpdateNodeSetColors(node As TreeGridNode)
        Dim set_ As CytoSet = _wsc.Sets.FindSetById(node.Cells(SetListIdColumnIdx).Value)
        ' Rows whose id no longer matches a set keep their old colors.
        If set_ IsNot Nothing Then
            node.Cells(SetColorColumnIdx).Style.BackColor = set_.colorOfSet
            node.Cells(SetColorColumnIdx).Style.SelectionBackColor = set_.colorOfSet
            node.Cells(SetVisibleColumnIdx).Style.BackColor = set_.colorOfSet
            node.Cells(SetVisibleColumnIdx).Style.SelectionBackColor = set_.colorOfSet
        End If
    End Sub

    Private Sub UpdateNodeSetName(node As TreeGridNode)
        Dim set_ As CytoSet = _wsc.Sets.FindSetById(node.Cells(SetListIdColumnIdx).Value)
        node.Cells(SetTreeColumnIdx).Value = set_.Name
    End Sub

    ''' <summary>
    ''' Full rebuild. Called with no argument, as the controller event does, it keeps the selection
    ''' LoadSetsIntoTgv set from SelectedSet. A selectid &gt;= 0 then overrides that and selects
    ''' only rows whose id cell equals it.
    ''' </summary>
    Public Sub updateSets(Optional selectid As Integer = -1) Handles _wsc.UpdateSets
        ' Loading rows sets cell values; the flag keeps CellValueChanged from treating them as
        ' renames.
        disableEvents = True

        LoadSetsIntoTgv(_wsc.Sets, _wsc.SelectedSet)

        ' Update the allowed buttons
        UpdateButtonStatus()

        ResizeColumns()


        If selectid >= 0 Then
            ' Special case when the user manually selects this entry
            For i As Integer = 0 To tgvSets.Rows.Count - 1
                If CInt(tgvSets.Rows(i).Cells(0).Value) = selectid Then
                    tgvSets.Rows(i).Selected = True
                Else
                    tgvSets.Rows(i).Selected = False
                End If
            Next
        End If
        disableEvents = False
    End Sub

    ''' <summary>
    ''' The refresh methods below share one pattern: raise the flag, rewrite cells from the
    ''' controller, drop the flag.
    ''' </summary>
    Sub updateSetColors()
        disableEvents = True
        ApplyTopLevel(AddressOf UpdateNodeSetColors)
        disableEvents = False
    End Sub

    Sub updateSetNames()
        disableEvents = True
        ApplyAll(AddressOf UpdateNodeSetName)
        disableEvents = False
    End Sub

    Sub updateSetVisibles()
        disableEvents = True
        ApplyAll(AddressOf UpdateNodeVisibility)
        disableEvents = False
    End Sub

    ''' <summary>
    ''' Takes effect on the next updateSets; setting it does not refresh the grid.
    ''' </summary>
    Public Property HideUnassignedParticleSet As Boolean
        Get
            Return _hideUnassignedParticleSet
        End Get
        Set(value As Boolean)
            _hideUnassignedParticleSet = value
        End Set
    End Property

    ''' <summary>
    ''' When True, LoadSetsIntoTgv adds only top-level nodes, so the components of combined and OR
    ''' sets are not shown.
    ''' </summary>
    Public Property removeChildSets As Boolean
        Get
            Return _removeChildSets
        End Get
        Set(value As Boolean)
            _removeChildSets = value
        End Set
    End Property

    Private Sub AddImageSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddImageSetToolStripMenuItem.Click
        _wsc.addAllImagesSet()
        updateSets()
    End Sub

    Private Sub AddCropResultSetsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddCropResultSetsToolStripMenuItem.Click
        _wsc.addCropResultsSets()
        updateSets()
    End Sub

    ''' <summary>
    ''' The controller moves its current set, so the controller's selection, not the clicked row,
    ''' decides which set moves.
    ''' </summary>
    Private Sub btnMoveSetUp_Click(sender As Object, e As EventArgs) Handles btnMoveSetUp.Click
        _wsc.moveCurrentSet(True)
        updateSets()
    End Sub

    Private Sub tsbMoveSetDown_Click(sender As Object, e As EventArgs) Handles btnMoveSetDown.Click
        _wsc.moveCurrentSet(False)
        updateSets()
    End Sub

    ''' <summary>
    ''' Exports the selected set as an IIF target file. A constructor that rejects the settings
    ''' throws InvalidIIFParametersException, which is shown as a message; other exceptions are not
    ''' caught here.
    ''' </summary>
    Private Sub tsmMakeIIFfile_Click(sender As Object, e As EventArgs) Handles tsmMakeIIFfile.Click, tsb1MakeIIFfile.Click
        Try
            Dim iifParam As New MeasurementSettings.IIFParameters(_wsc.Cytosettings, _wsc.SelectedSet)

            Dim d As New SaveFileDialog
            d.AddExtension = True
            d.Filter = "Image In Flow Target files (*.iif)|*.iif"
            d.DefaultExt = ".iif"
            d.OverwritePrompt = True

            ' The first export starts in the standard IIF folder; afterwards the folder of the
            ' last saved file is remembered in the settings.
            If My.Settings.lastIIFPath = "" Then
                My.Settings.lastIIFPath = Dirs.stdIIFDirPath
            End If

            d.InitialDirectory = My.Settings.lastIIFPath
            If (d.ShowDialog() = DialogResult.OK) Then
                iifParam.saveToFile(d.FileName)
                My.Settings.lastIIFPath = IO.Path.GetDirectoryName(d.FileName)
            End If
        Catch ex As SolraVik.InvalidIIFParametersException
            MessageBox.Show(ex.Message, "Could not create IIF target!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tsbAddUnassignedSet_Click(sender As Object, e As EventArgs) Handles tsbAddUnassignedSet.Click
        _wsc.addUnassignedParticlesSet()
        updateSets()
    End Sub

    ''' <summary>
    ''' Reads the controller's SelectedSet rather than the row under the mouse. tgvSets_MouseDown
    ''' selects the right-clicked row and its set first, so both match when the menu opens.
    ''' </summary>
    Private Sub contextMenuSetsList_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles contextMenuSetsList.Opening
        Dim type As cytoSetType = _wsc.SelectedSet.type

        'don't allow certain sets to be copied or name changed 
        If type = cytoSetType.ImageFocusSet OrElse type = cytoSetType.remainingParticleSet OrElse type = cytoSetType.all Then
            contextMenuSetsList.Items("tsmDuplicateSet").Enabled = False
            tsmChangeNameOfSet.Enabled = False
        Else
            contextMenuSetsList.Items("tsmDuplicateSet").Enabled = True
            tsmChangeNameOfSet.Enabled = True
        End If

        ' Every set except "all" can be deleted from the menu.
        contextMenuSetsList.Items("tsmDeleteSet").Enabled = Not (type = cytoSetType.all)
    End Sub

    ''' <summary>
    ''' A right click also changes the selection, so the context menu acts on the row that was
    ''' clicked.
    ''' </summary>
    Private Sub tgvSets_MouseDown(sender As Object, e As MouseEventArgs) Handles tgvSets.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Dim ClickedInfo As DataGridView.HitTestInfo = tgvSets.HitTest(e.X, e.Y)
            If ClickedInfo.RowIndex >= 0 Then
                tgvSets.ClearSelection()
                tgvSets.Rows(ClickedInfo.RowIndex).Selected = True
                Using New ShowWaitCursor
                    SelectSet(tgvSets.Rows(ClickedInfo.RowIndex).Cells(SetListIdColumnIdx).Value)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' The flag is held while the controller changes its selection and the buttons and checkbox are
    ''' updated, so those changes are not sent back.
    ''' </summary>
    Protected Overridable Sub SelectSet(listid As Integer)
        disableEvents = True
        _wsc.SelectSet(listid)
        UpdateButtonStatus()
        disableEvents = False
    End Sub

    Public Property ButtonIIFVisible As Boolean
        Get
            Return ToolStripDropDownButtonIIF.Visible
        End Get
        Set(value As Boolean)
            ToolStripDropDownButtonIIF.Visible = value
        End Set
    End Property

    Private Sub LoadIIFParameterSetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadIIFParameterSetToolStripMenuItem.Click
        MsgBox("Due to support for multiple files, this button has been moved inside the image viewer window.")
    End Sub

    ''' <summary>
    ''' The sets are serialized together with the controller's Cytosettings.
    ''' </summary>
    Private Sub tsmiSetLibrarySave_Click(sender As Object, e As EventArgs) Handles tsmiSetLibrarySave.Click
        Try
            Dim save As New SaveFileDialog With {
                .InitialDirectory = Dirs.stdSetListsDirPath,
                .Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*",
                .FilterIndex = 1,
                .RestoreDirectory = True
            }

            If save.ShowDialog = DialogResult.OK Then
                SetsList.XmlSerialize(_wsc.Sets, _wsc.Cytosettings, save.FileName)
            End If
        Catch ex As Exception
            MsgBox("Failed to save Set Library: " & ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' The file is deserialized before anything is deleted, so a file that fails to load leaves the
    ''' current sets in place; only then are all sets replaced.
    ''' </summary>
    Private Sub tsmiSetLibraryLoad_Click(sender As Object, e As EventArgs) Handles tsmiSetLibraryLoad.Click
        Try
            Dim dialog As New OpenFileDialog With {
                .InitialDirectory = Dirs.stdSetListsDirPath,
                .Filter = "xml files (*.xml)|*.xml|All files (*.*)|*.*",
                .FilterIndex = 1,
                .RestoreDirectory = True
            }
            If dialog.ShowDialog = DialogResult.OK Then
                Dim sl As SetsList = SetsList.XmlDeSerialize(_wsc.Cytosettings, dialog.FileName)
                _wsc.deleteAllSets()
                _wsc.AddSetsList(sl)
                updateSets()
            End If
        Catch ex As Exception
            MsgBox("Failed to load Set Library: " & ex.Message, MsgBoxStyle.Exclamation, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on user clicks; UpdateButtonStatus sets Checked while disableEvents is True, and
    ''' that change is ignored here.
    ''' </summary>
    Private Sub cbSetsListExcluseveSets_CheckedChanged(sender As Object, e As EventArgs) Handles cbSetsListExclusiveSets.CheckedChanged
        If Not disableEvents Then
            _wsc.SetExclusiveSetMode(cbSetsListExclusiveSets.Checked)
        End If
    End Sub
End Class
