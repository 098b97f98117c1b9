<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlSetsList
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing Then
                _boldFont.Dispose()
                _italicFont.Dispose()
            End If

            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.contextMenuSetsList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmDuplicateSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDeleteSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmChangeNameOfSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmChangeColorOfSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmMakeIIFfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tgvSets = New AdvancedDataGridView.TreeGridView()
        Me.SetsListId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SetColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SetIsVisible = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SetName = New AdvancedDataGridView.TreeGridColumn()
        Me.pictureBoxSetsBar = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbSetsListExclusiveSets = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New SolraVik.GUI.ToolStripEx()
        Me.tsdbSetLibrarySaveLoad = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsmiSetLibrarySave = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSetLibraryLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbAddSet = New System.Windows.Forms.ToolStripButton()
        Me.tsbDeleteSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbDeleteAllSets = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbAddCombinedSet = New System.Windows.Forms.ToolStripButton()
        Me.tsbAddUnassignedSet = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButtonIIF = New System.Windows.Forms.ToolStripDropDownButton()
        Me.AddImageSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsb1MakeIIFfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadIIFParameterSetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddCropResultSetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnMoveSetUp = New System.Windows.Forms.ToolStripButton()
        Me.btnMoveSetDown = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmSetMenu = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsbDuplicateSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbsChangeNameOfSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsbChangeColorOfSet = New System.Windows.Forms.ToolStripMenuItem()
        Me.contextMenuSetsList.SuspendLayout()
        CType(Me.tgvSets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictureBoxSetsBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'contextMenuSetsList
        '
        Me.contextMenuSetsList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmDuplicateSet, Me.tsmDeleteSet, Me.tsmChangeNameOfSet, Me.tsmChangeColorOfSet, Me.ToolStripSeparator2, Me.tsmMakeIIFfile})
        Me.contextMenuSetsList.Name = "contextMenuSetsList"
        Me.contextMenuSetsList.Size = New System.Drawing.Size(227, 120)
        '
        'tsmDuplicateSet
        '
        Me.tsmDuplicateSet.Image = My.Resources.Resources.Duplicate_selsets
        Me.tsmDuplicateSet.Name = "tsmDuplicateSet"
        Me.tsmDuplicateSet.Size = New System.Drawing.Size(226, 22)
        Me.tsmDuplicateSet.Text = "Duplicate set"
        '
        'tsmDeleteSet
        '
        Me.tsmDeleteSet.Image = My.Resources.Resources.cross_small
        Me.tsmDeleteSet.Name = "tsmDeleteSet"
        Me.tsmDeleteSet.Size = New System.Drawing.Size(226, 22)
        Me.tsmDeleteSet.Text = "Delete selected set"
        '
        'tsmChangeNameOfSet
        '
        Me.tsmChangeNameOfSet.Image = My.Resources.Resources.change_name
        Me.tsmChangeNameOfSet.Name = "tsmChangeNameOfSet"
        Me.tsmChangeNameOfSet.Size = New System.Drawing.Size(226, 22)
        Me.tsmChangeNameOfSet.Text = "Change name of set"
        '
        'tsmChangeColorOfSet
        '
        Me.tsmChangeColorOfSet.Image = My.Resources.Resources.color_swatch
        Me.tsmChangeColorOfSet.Name = "tsmChangeColorOfSet"
        Me.tsmChangeColorOfSet.Size = New System.Drawing.Size(226, 22)
        Me.tsmChangeColorOfSet.Text = "Change color of set"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(223, 6)
        '
        'tsmMakeIIFfile
        '
        Me.tsmMakeIIFfile.Image = My.Resources.Resources.camera__arrow
        Me.tsmMakeIIFfile.Name = "tsmMakeIIFfile"
        Me.tsmMakeIIFfile.Size = New System.Drawing.Size(226, 22)
        Me.tsmMakeIIFfile.Text = "Export as Imaging Target File"
        '
        'tgvSets
        '
        Me.tgvSets.AllowUserToAddRows = False
        Me.tgvSets.AllowUserToDeleteRows = False
        Me.tgvSets.AllowUserToResizeRows = False
        Me.tgvSets.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tgvSets.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SetsListId, Me.SetColor, Me.SetIsVisible, Me.SetName})
        Me.tgvSets.ContextMenuStrip = Me.contextMenuSetsList
        Me.tgvSets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tgvSets.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.tgvSets.ImageList = Nothing
        Me.tgvSets.Location = New System.Drawing.Point(0, 25)
        Me.tgvSets.MultiSelect = False
        Me.tgvSets.Name = "tgvSets"
        Me.tgvSets.RowHeadersVisible = False
        Me.tgvSets.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tgvSets.Size = New System.Drawing.Size(639, 351)
        Me.tgvSets.TabIndex = 32
        '
        'SetsListId
        '
        Me.SetsListId.HeaderText = ""
        Me.SetsListId.MinimumWidth = 30
        Me.SetsListId.Name = "SetsListId"
        Me.SetsListId.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SetsListId.Visible = False
        '
        'SetColor
        '
        Me.SetColor.HeaderText = ""
        Me.SetColor.MinimumWidth = 20
        Me.SetColor.Name = "SetColor"
        Me.SetColor.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.SetColor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SetColor.Visible = False
        '
        'SetIsVisible
        '
        Me.SetIsVisible.FillWeight = 1.0!
        Me.SetIsVisible.HeaderText = "View"
        Me.SetIsVisible.MinimumWidth = 40
        Me.SetIsVisible.Name = "SetIsVisible"
        Me.SetIsVisible.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'SetName
        '
        Me.SetName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SetName.DefaultNodeImage = Nothing
        Me.SetName.HeaderText = "Name"
        Me.SetName.Name = "SetName"
        Me.SetName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.SetName.Width = 443
        '
        'pictureBoxSetsBar
        '
        Me.pictureBoxSetsBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pictureBoxSetsBar.Location = New System.Drawing.Point(0, 376)
        Me.pictureBoxSetsBar.Name = "pictureBoxSetsBar"
        Me.pictureBoxSetsBar.Size = New System.Drawing.Size(639, 12)
        Me.pictureBoxSetsBar.TabIndex = 31
        Me.pictureBoxSetsBar.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbSetsListExclusiveSets)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 349)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(639, 27)
        Me.Panel1.TabIndex = 33
        '
        'cbSetsListExclusiveSets
        '
        Me.cbSetsListExclusiveSets.AutoSize = True
        Me.cbSetsListExclusiveSets.Location = New System.Drawing.Point(13, 7)
        Me.cbSetsListExclusiveSets.Name = "cbSetsListExclusiveSets"
        Me.cbSetsListExclusiveSets.Size = New System.Drawing.Size(95, 17)
        Me.cbSetsListExclusiveSets.TabIndex = 0
        Me.cbSetsListExclusiveSets.Text = "Exclusive Sets"
        Me.cbSetsListExclusiveSets.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsdbSetLibrarySaveLoad, Me.ToolStripSeparator3, Me.tsbAddSet, Me.tsbDeleteSet, Me.tsbDeleteAllSets, Me.tsbAddCombinedSet, Me.tsbAddUnassignedSet, Me.ToolStripDropDownButtonIIF, Me.ToolStripSeparator1, Me.btnMoveSetUp, Me.btnMoveSetDown, Me.ToolStripSeparator5, Me.tsmSetMenu})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(639, 25)
        Me.ToolStrip1.TabIndex = 30
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsdbSetLibrarySaveLoad
        '
        Me.tsdbSetLibrarySaveLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsdbSetLibrarySaveLoad.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSetLibrarySave, Me.tsmiSetLibraryLoad})
        Me.tsdbSetLibrarySaveLoad.Image = My.Resources.Resources.folder
        Me.tsdbSetLibrarySaveLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsdbSetLibrarySaveLoad.Name = "tsdbSetLibrarySaveLoad"
        Me.tsdbSetLibrarySaveLoad.Size = New System.Drawing.Size(29, 22)
        Me.tsdbSetLibrarySaveLoad.Text = "Save or load library"
        '
        'tsmiSetLibrarySave
        '
        Me.tsmiSetLibrarySave.Name = "tsmiSetLibrarySave"
        Me.tsmiSetLibrarySave.Size = New System.Drawing.Size(180, 22)
        Me.tsmiSetLibrarySave.Text = "Save"
        '
        'tsmiSetLibraryLoad
        '
        Me.tsmiSetLibraryLoad.Name = "tsmiSetLibraryLoad"
        Me.tsmiSetLibraryLoad.Size = New System.Drawing.Size(180, 22)
        Me.tsmiSetLibraryLoad.Text = "Load"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAddSet
        '
        Me.tsbAddSet.Image = My.Resources.Resources.plus_small
        Me.tsbAddSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddSet.Name = "tsbAddSet"
        Me.tsbAddSet.Size = New System.Drawing.Size(23, 22)
        Me.tsbAddSet.ToolTipText = "Add set"
        '
        'tsbDeleteSet
        '
        Me.tsbDeleteSet.Image = My.Resources.Resources.cross_small
        Me.tsbDeleteSet.Name = "tsbDeleteSet"
        Me.tsbDeleteSet.Size = New System.Drawing.Size(28, 25)
        Me.tsbDeleteSet.ToolTipText = "Delete selected set"
        '
        'tsbDeleteAllSets
        '
        Me.tsbDeleteAllSets.Image = My.Resources.Resources.crosses_small
        Me.tsbDeleteAllSets.Name = "tsbDeleteAllSets"
        Me.tsbDeleteAllSets.Size = New System.Drawing.Size(28, 25)
        Me.tsbDeleteAllSets.ToolTipText = "Delete all"
        '
        'tsbAddCombinedSet
        '
        Me.tsbAddCombinedSet.Image = My.Resources.Resources.sql_join
        Me.tsbAddCombinedSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddCombinedSet.Name = "tsbAddCombinedSet"
        Me.tsbAddCombinedSet.Size = New System.Drawing.Size(23, 22)
        Me.tsbAddCombinedSet.ToolTipText = "Combine set"
        '
        'tsbAddUnassignedSet
        '
        Me.tsbAddUnassignedSet.Image = My.Resources.Resources.funnel__plus
        Me.tsbAddUnassignedSet.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAddUnassignedSet.Name = "tsbAddUnassignedSet"
        Me.tsbAddUnassignedSet.Size = New System.Drawing.Size(23, 22)
        Me.tsbAddUnassignedSet.ToolTipText = "Add Remaining Particles Set"
        '
        'ToolStripDropDownButtonIIF
        '
        Me.ToolStripDropDownButtonIIF.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButtonIIF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddImageSetToolStripMenuItem, Me.tsb1MakeIIFfile, Me.LoadIIFParameterSetToolStripMenuItem, Me.AddCropResultSetsToolStripMenuItem})
        Me.ToolStripDropDownButtonIIF.Image = My.Resources.Resources.camera
        Me.ToolStripDropDownButtonIIF.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonIIF.Name = "ToolStripDropDownButtonIIF"
        Me.ToolStripDropDownButtonIIF.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButtonIIF.Text = "Image in Flow sets"
        '
        'AddImageSetToolStripMenuItem
        '
        Me.AddImageSetToolStripMenuItem.Image = My.Resources.Resources.camera__plus
        Me.AddImageSetToolStripMenuItem.Name = "AddImageSetToolStripMenuItem"
        Me.AddImageSetToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.AddImageSetToolStripMenuItem.Text = "Add imaged particles set"
        Me.AddImageSetToolStripMenuItem.ToolTipText = "Adds a set which contains only the imaged particles"
        '
        'tsb1MakeIIFfile
        '
        Me.tsb1MakeIIFfile.Image = My.Resources.Resources.camera__arrow
        Me.tsb1MakeIIFfile.Name = "tsb1MakeIIFfile"
        Me.tsb1MakeIIFfile.Size = New System.Drawing.Size(272, 22)
        Me.tsb1MakeIIFfile.Text = "Export selected as Imaging Target File"
        '
        'LoadIIFParameterSetToolStripMenuItem
        '
        Me.LoadIIFParameterSetToolStripMenuItem.Image = My.Resources.Resources.Import_export_icon
        Me.LoadIIFParameterSetToolStripMenuItem.Name = "LoadIIFParameterSetToolStripMenuItem"
        Me.LoadIIFParameterSetToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.LoadIIFParameterSetToolStripMenuItem.Text = "Load IIF parameter set"
        Me.LoadIIFParameterSetToolStripMenuItem.ToolTipText = "Loads and adds the sets used as the IIF  parameters from in the currently used da" & _
    "tafile"
        '
        'AddCropResultSetsToolStripMenuItem
        '
        Me.AddCropResultSetsToolStripMenuItem.Name = "AddCropResultSetsToolStripMenuItem"
        Me.AddCropResultSetsToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.AddCropResultSetsToolStripMenuItem.Text = "Add Crop ResultSets"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btnMoveSetUp
        '
        Me.btnMoveSetUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMoveSetUp.Image = My.Resources.Resources.arrow_090
        Me.btnMoveSetUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMoveSetUp.Name = "btnMoveSetUp"
        Me.btnMoveSetUp.Size = New System.Drawing.Size(23, 22)
        Me.btnMoveSetUp.Text = "Move current set up"
        '
        'btnMoveSetDown
        '
        Me.btnMoveSetDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnMoveSetDown.Image = My.Resources.Resources.arrow_270
        Me.btnMoveSetDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnMoveSetDown.Name = "btnMoveSetDown"
        Me.btnMoveSetDown.Size = New System.Drawing.Size(23, 22)
        Me.btnMoveSetDown.Text = "Move current set down"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'tsmSetMenu
        '
        Me.tsmSetMenu.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsmSetMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbDuplicateSet, Me.ToolStripSeparator4, Me.tbsChangeNameOfSet, Me.tsbChangeColorOfSet})
        Me.tsmSetMenu.Image = My.Resources.Resources.advanced_sets
        Me.tsmSetMenu.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsmSetMenu.Name = "tsmSetMenu"
        Me.tsmSetMenu.Size = New System.Drawing.Size(29, 22)
        Me.tsmSetMenu.Text = "More selected set options"
        '
        'tsbDuplicateSet
        '
        Me.tsbDuplicateSet.Image = My.Resources.Resources.Duplicate_selsets
        Me.tsbDuplicateSet.Name = "tsbDuplicateSet"
        Me.tsbDuplicateSet.Size = New System.Drawing.Size(180, 22)
        Me.tsbDuplicateSet.Text = "Duplicate set"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(177, 6)
        '
        'tbsChangeNameOfSet
        '
        Me.tbsChangeNameOfSet.Image = My.Resources.Resources.change_name
        Me.tbsChangeNameOfSet.Name = "tbsChangeNameOfSet"
        Me.tbsChangeNameOfSet.Size = New System.Drawing.Size(180, 22)
        Me.tbsChangeNameOfSet.Text = "Change name of set"
        '
        'tsbChangeColorOfSet
        '
        Me.tsbChangeColorOfSet.Image = My.Resources.Resources.color_swatch
        Me.tsbChangeColorOfSet.Name = "tsbChangeColorOfSet"
        Me.tsbChangeColorOfSet.Size = New System.Drawing.Size(180, 22)
        Me.tsbChangeColorOfSet.Text = "Change color of set"
        '
        'ctrlSetsList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.tgvSets)
        Me.Controls.Add(Me.pictureBoxSetsBar)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ctrlSetsList"
        Me.Size = New System.Drawing.Size(639, 388)
        Me.contextMenuSetsList.ResumeLayout(False)
        CType(Me.tgvSets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictureBoxSetsBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ToolStrip1 As SolraVik.GUI.ToolStripEx
    Friend WithEvents tsbAddSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents contextMenuSetsList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmDeleteSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pictureBoxSetsBar As System.Windows.Forms.PictureBox
    Friend WithEvents tsmChangeColorOfSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbAddCombinedSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsmDuplicateSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnMoveSetUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnMoveSetDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmMakeIIFfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbAddUnassignedSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents tgvSets As AdvancedDataGridView.TreeGridView
    Friend WithEvents tsmChangeNameOfSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButtonIIF As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AddImageSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbDeleteSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbDeleteAllSets As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsb1MakeIIFfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmSetMenu As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsbDuplicateSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbsChangeNameOfSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbChangeColorOfSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LoadIIFParameterSetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetsListId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SetColor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SetIsVisible As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents SetName As AdvancedDataGridView.TreeGridColumn
    Friend WithEvents AddCropResultSetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsdbSetLibrarySaveLoad As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsmiSetLibrarySave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSetLibraryLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbSetsListExclusiveSets As System.Windows.Forms.CheckBox

End Class
