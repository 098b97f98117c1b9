<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlHistogram
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' unsubscribe from receiving Layout changes
            RemoveHandler LayoutSettingsChanged, AddressOf handleLayoutSettingsChanged

            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlHistogram))
        Me.histGraph = New ZedGraphControlEx()
        Me.gridStatistics = New System.Windows.Forms.DataGridView()
        Me.ColorColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMean = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnCollapse = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStripEx1 = New SolraVik.GUI.ToolStripEx()
        Me.tsbNumberOfBins = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbCumulMode = New System.Windows.Forms.ToolStripButton()
        Me.btnOverlayNorm = New System.Windows.Forms.ToolStripButton()
        Me.btnLogscale = New System.Windows.Forms.ToolStripButton()
        Me.btn3Sig = New System.Windows.Forms.ToolStripButton()
        Me.tsbSaveImage = New System.Windows.Forms.ToolStripButton()
        Me.tsbZoomToFit = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnSaveData = New System.Windows.Forms.ToolStripButton()
        CType(Me.gridStatistics, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ToolStripEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'histGraph
        '
        Me.histGraph.CustomCursor = System.Windows.Forms.Cursors.Default
        Me.histGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.histGraph.Location = New System.Drawing.Point(0, 0)
        Me.histGraph.Name = "histGraph"
        Me.histGraph.PanButtons2 = System.Windows.Forms.MouseButtons.None
        Me.histGraph.PanModifierKeys = System.Windows.Forms.Keys.None
        Me.histGraph.ScrollGrace = 0R
        Me.histGraph.ScrollMaxX = 0R
        Me.histGraph.ScrollMaxY = 0R
        Me.histGraph.ScrollMaxY2 = 0R
        Me.histGraph.ScrollMinX = 0R
        Me.histGraph.ScrollMinY = 0R
        Me.histGraph.ScrollMinY2 = 0R
        Me.histGraph.SelectModifierKeys = System.Windows.Forms.Keys.None
        Me.histGraph.Size = New System.Drawing.Size(767, 343)
        Me.histGraph.TabIndex = 0
        '
        'gridStatistics
        '
        Me.gridStatistics.AllowUserToAddRows = False
        Me.gridStatistics.AllowUserToDeleteRows = False
        Me.gridStatistics.AllowUserToResizeRows = False
        Me.gridStatistics.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridStatistics.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.gridStatistics.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridStatistics.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColorColumn, Me.colSet, Me.colMean, Me.colStd})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridStatistics.DefaultCellStyle = DataGridViewCellStyle5
        Me.gridStatistics.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridStatistics.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gridStatistics.Location = New System.Drawing.Point(0, 0)
        Me.gridStatistics.Name = "gridStatistics"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridStatistics.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.gridStatistics.RowHeadersVisible = False
        Me.gridStatistics.Size = New System.Drawing.Size(767, 149)
        Me.gridStatistics.TabIndex = 2
        '
        'ColorColumn
        '
        Me.ColorColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ColorColumn.Frozen = True
        Me.ColorColumn.MinimumWidth = 15
        Me.ColorColumn.Name = "ColorColumn"
        Me.ColorColumn.Width = 24
        '
        'colSet
        '
        Me.colSet.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colSet.HeaderText = "Set"
        Me.colSet.Name = "colSet"
        Me.colSet.ReadOnly = True
        '
        'colMean
        '
        Me.colMean.HeaderText = "Mean"
        Me.colMean.MinimumWidth = 70
        Me.colMean.Name = "colMean"
        Me.colMean.ReadOnly = True
        '
        'colStd
        '
        Me.colStd.HeaderText = "Standard deviation"
        Me.colStd.MinimumWidth = 70
        Me.colStd.Name = "colStd"
        Me.colStd.ReadOnly = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 25)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnCollapse)
        Me.SplitContainer1.Panel1.Controls.Add(Me.histGraph)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.gridStatistics)
        Me.SplitContainer1.Size = New System.Drawing.Size(767, 496)
        Me.SplitContainer1.SplitterDistance = 343
        Me.SplitContainer1.TabIndex = 3
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCollapse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCollapse.Image = My.Resources.Resources.control_270_small
        Me.btnCollapse.Location = New System.Drawing.Point(0, 325)
        Me.btnCollapse.Name = "btnCollapse"
        Me.btnCollapse.Size = New System.Drawing.Size(42, 18)
        Me.btnCollapse.TabIndex = 1
        Me.btnCollapse.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Set"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Mean"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 70
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Standard deviation"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 70
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'ToolStripEx1
        '
        Me.ToolStripEx1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripEx1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNumberOfBins, Me.ToolStripSeparator1, Me.tsbCumulMode, Me.btnOverlayNorm, Me.btnLogscale, Me.btn3Sig, Me.tsbSaveImage, Me.tsbZoomToFit, Me.tsBtnSaveData})
        Me.ToolStripEx1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripEx1.Name = "ToolStripEx1"
        Me.ToolStripEx1.Size = New System.Drawing.Size(767, 25)
        Me.ToolStripEx1.TabIndex = 1
        Me.ToolStripEx1.Text = "ToolStripEx1"
        '
        'tsbNumberOfBins
        '
        Me.tsbNumberOfBins.Items.AddRange(New Object() {"8", "16", "32", "64", "128", "256", "512"})
        Me.tsbNumberOfBins.Name = "tsbNumberOfBins"
        Me.tsbNumberOfBins.Size = New System.Drawing.Size(121, 25)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbCumulMode
        '
        Me.tsbCumulMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCumulMode.Image = My.Resources.Resources.sum
        Me.tsbCumulMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCumulMode.Name = "tsbCumulMode"
        Me.tsbCumulMode.Size = New System.Drawing.Size(23, 22)
        Me.tsbCumulMode.Text = "Cumulative Mode"
        '
        'btnOverlayNorm
        '
        Me.btnOverlayNorm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOverlayNorm.Image = My.Resources.Resources.gauss
        Me.btnOverlayNorm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOverlayNorm.Name = "btnOverlayNorm"
        Me.btnOverlayNorm.Size = New System.Drawing.Size(23, 22)
        Me.btnOverlayNorm.Text = "Overlay Gauss"
        '
        'btnLogscale
        '
        Me.btnLogscale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnLogscale.Image = CType(resources.GetObject("btnLogscale.Image"), System.Drawing.Image)
        Me.btnLogscale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLogscale.Name = "btnLogscale"
        Me.btnLogscale.Size = New System.Drawing.Size(31, 22)
        Me.btnLogscale.Text = "Log"
        Me.btnLogscale.ToolTipText = "Use logaritmic scale"
        '
        'btn3Sig
        '
        Me.btn3Sig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn3Sig.Image = My.Resources.Resources._3sigrange
        Me.btn3Sig.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn3Sig.Name = "btn3Sig"
        Me.btn3Sig.Size = New System.Drawing.Size(23, 22)
        Me.btn3Sig.Text = "Range: 3 sigma or max"
        '
        'tsbSaveImage
        '
        Me.tsbSaveImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveImage.Image = My.Resources.Resources.image_export
        Me.tsbSaveImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveImage.Name = "tsbSaveImage"
        Me.tsbSaveImage.Size = New System.Drawing.Size(23, 22)
        Me.tsbSaveImage.Text = "Save current histogram as image"
        '
        'tsbZoomToFit
        '
        Me.tsbZoomToFit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbZoomToFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbZoomToFit.Image = My.Resources.Resources.magnifier_zoom_fit
        Me.tsbZoomToFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoomToFit.Name = "tsbZoomToFit"
        Me.tsbZoomToFit.Size = New System.Drawing.Size(23, 22)
        Me.tsbZoomToFit.Text = "Zoom to fit"
        '
        'tsBtnSaveData
        '
        Me.tsBtnSaveData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnSaveData.Image = My.Resources.Resources.disk_black
        Me.tsBtnSaveData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnSaveData.Name = "tsBtnSaveData"
        Me.tsBtnSaveData.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnSaveData.Text = "Export histogram data to csv file"
        '
        'ctrlHistogram
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripEx1)
        Me.Name = "ctrlHistogram"
        Me.Size = New System.Drawing.Size(767, 521)
        CType(Me.gridStatistics, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ToolStripEx1.ResumeLayout(False)
        Me.ToolStripEx1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents histGraph As ZedGraphControlEx
    Friend WithEvents ToolStripEx1 As SolraVik.GUI.ToolStripEx
    Friend WithEvents tsbCumulMode As ToolStripButton
    Friend WithEvents tsbNumberOfBins As ToolStripComboBox
    Friend WithEvents btnOverlayNorm As ToolStripButton
    Friend WithEvents btnLogscale As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents btn3Sig As ToolStripButton
    Friend WithEvents tsbSaveImage As ToolStripButton
    Friend WithEvents gridStatistics As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents btnCollapse As Button
    Friend WithEvents ColorColumn As DataGridViewTextBoxColumn
    Friend WithEvents colSet As DataGridViewTextBoxColumn
    Friend WithEvents colMean As DataGridViewTextBoxColumn
    Friend WithEvents colStd As DataGridViewTextBoxColumn
    Friend WithEvents tsbZoomToFit As ToolStripButton
    Friend WithEvents tsBtnSaveData As ToolStripButton
End Class
