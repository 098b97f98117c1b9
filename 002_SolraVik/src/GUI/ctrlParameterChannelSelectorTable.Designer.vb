Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlParameterChannelSelectorTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlParameterChannelSelectorTable))
        Me.tableParameterChannels = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1 = New SolraVik.GUI.ToolStripEx()
        Me.cmdDefault = New System.Windows.Forms.ToolStripButton()
        Me.cmdAll = New System.Windows.Forms.ToolStripButton()
        Me.cmdClr = New System.Windows.Forms.ToolStripButton()
        CType(Me.tableParameterChannels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tableParameterChannels
        '
        Me.tableParameterChannels.AllowUserToAddRows = False
        Me.tableParameterChannels.AllowUserToDeleteRows = False
        Me.tableParameterChannels.AllowUserToResizeColumns = False
        Me.tableParameterChannels.AllowUserToResizeRows = False
        Me.tableParameterChannels.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.tableParameterChannels.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.tableParameterChannels.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tableParameterChannels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableParameterChannels.Location = New System.Drawing.Point(0, 25)
        Me.tableParameterChannels.MultiSelect = False
        Me.tableParameterChannels.Name = "tableParameterChannels"
        Me.tableParameterChannels.RowHeadersWidth = 20
        Me.tableParameterChannels.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.tableParameterChannels.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.tableParameterChannels.Size = New System.Drawing.Size(581, 346)
        Me.tableParameterChannels.TabIndex = 3
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdDefault, Me.cmdAll, Me.cmdClr})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(581, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'cmdDefault
        '
        Me.cmdDefault.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdDefault.Image = CType(resources.GetObject("cmdDefault.Image"), System.Drawing.Image)
        Me.cmdDefault.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.Size = New System.Drawing.Size(100, 22)
        Me.cmdDefault.Text = "Select default set"
        '
        'cmdAll
        '
        Me.cmdAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdAll.Image = CType(resources.GetObject("cmdAll.Image"), System.Drawing.Image)
        Me.cmdAll.Name = "cmdAll"
        Me.cmdAll.Size = New System.Drawing.Size(57, 22)
        Me.cmdAll.Text = "Select all"
        '
        'cmdClr
        '
        Me.cmdClr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.cmdClr.Image = CType(resources.GetObject("cmdClr.Image"), System.Drawing.Image)
        Me.cmdClr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdClr.Name = "cmdClr"
        Me.cmdClr.Size = New System.Drawing.Size(70, 22)
        Me.cmdClr.Text = "Deselect all"
        '
        'ctrlParameterChannelSelectorTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tableParameterChannels)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ctrlParameterChannelSelectorTable"
        Me.Size = New System.Drawing.Size(581, 371)
        CType(Me.tableParameterChannels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tableParameterChannels As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip1 As SolraVik.GUI.ToolStripEx
    Friend WithEvents cmdDefault As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmdClr As System.Windows.Forms.ToolStripButton

End Class
End Namespace
