<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgSetCombiner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgSetCombiner))
        Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.rbOr = New System.Windows.Forms.RadioButton()
        Me.rbAnd = New System.Windows.Forms.RadioButton()
        Me.rbNot = New System.Windows.Forms.RadioButton()
        Me.grpSet1 = New System.Windows.Forms.GroupBox()
        Me.grpSet2 = New System.Windows.Forms.GroupBox()
        Me.grpResult = New System.Windows.Forms.GroupBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.tbName = New System.Windows.Forms.TextBox()
        Me.pnlColor = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnPreview = New System.Windows.Forms.Button()
        Me.TableLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.grpResult.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel
        '
        Me.TableLayoutPanel.ColumnCount = 1
        Me.TableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.Controls.Add(Me.TableLayoutPanel1, 0, 2)
        Me.TableLayoutPanel.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel.Controls.Add(Me.grpResult, 0, 1)
        Me.TableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel.Name = "TableLayoutPanel"
        Me.TableLayoutPanel.RowCount = 3
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 50.0!))
        Me.TableLayoutPanel.Size = New System.Drawing.Size(652, 373)
        Me.TableLayoutPanel.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(482, 333)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 3, 20, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(150, 30)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(69, 24)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel_Button.Location = New System.Drawing.Point(78, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(69, 24)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.grpSet1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.grpSet2, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(646, 237)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.rbOr, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.rbAnd, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.rbNot, 0, 2)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(266, 58)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(114, 120)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'rbOr
        '
        Me.rbOr.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbOr.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbOr.Checked = True
        Me.rbOr.Image = My.Resources.Resources.combine_OR_red
        Me.rbOr.Location = New System.Drawing.Point(8, 9)
        Me.rbOr.Name = "rbOr"
        Me.rbOr.Size = New System.Drawing.Size(97, 21)
        Me.rbOr.TabIndex = 0
        Me.rbOr.TabStop = True
        Me.rbOr.Tag = "Or"
        Me.rbOr.Text = "Plus"
        Me.rbOr.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.rbOr, """Or"" means that any particle that is in set 1 or set 2 gets added to the new set." &
        "")
        Me.rbOr.UseVisualStyleBackColor = True
        '
        'rbAnd
        '
        Me.rbAnd.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbAnd.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbAnd.Image = My.Resources.Resources.combine_AND_red
        Me.rbAnd.Location = New System.Drawing.Point(8, 49)
        Me.rbAnd.Name = "rbAnd"
        Me.rbAnd.Size = New System.Drawing.Size(97, 21)
        Me.rbAnd.TabIndex = 0
        Me.rbAnd.Tag = "And"
        Me.rbAnd.Text = "Intersection"
        Me.rbAnd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.rbAnd, """And"" means that any particle that is in set 1 and set 2 simultaneously gets adde" &
        "d to the new set.")
        Me.rbAnd.UseVisualStyleBackColor = True
        '
        'rbNot
        '
        Me.rbNot.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rbNot.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbNot.Image = My.Resources.Resources.combine_NOT_red
        Me.rbNot.Location = New System.Drawing.Point(8, 89)
        Me.rbNot.Name = "rbNot"
        Me.rbNot.Size = New System.Drawing.Size(97, 21)
        Me.rbNot.TabIndex = 0
        Me.rbNot.Tag = "Not"
        Me.rbNot.Text = "Minus"
        Me.rbNot.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.rbNot, """Not"" means that any particle that is in set 1, but not in set 2 gets added to t" &
        "he new set.")
        Me.rbNot.UseVisualStyleBackColor = True
        '
        'grpSet1
        '
        Me.grpSet1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSet1.Location = New System.Drawing.Point(3, 3)
        Me.grpSet1.Name = "grpSet1"
        Me.grpSet1.Size = New System.Drawing.Size(257, 231)
        Me.grpSet1.TabIndex = 1
        Me.grpSet1.TabStop = False
        Me.grpSet1.Text = "Set 1"
        '
        'grpSet2
        '
        Me.grpSet2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSet2.Location = New System.Drawing.Point(386, 3)
        Me.grpSet2.Name = "grpSet2"
        Me.grpSet2.Size = New System.Drawing.Size(257, 231)
        Me.grpSet2.TabIndex = 2
        Me.grpSet2.TabStop = False
        Me.grpSet2.Text = "Set 2"
        '
        'grpResult
        '
        Me.grpResult.Controls.Add(Me.btnPreview)
        Me.grpResult.Controls.Add(Me.lblName)
        Me.grpResult.Controls.Add(Me.tbName)
        Me.grpResult.Controls.Add(Me.pnlColor)
        Me.grpResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpResult.Location = New System.Drawing.Point(3, 246)
        Me.grpResult.Name = "grpResult"
        Me.grpResult.Size = New System.Drawing.Size(646, 74)
        Me.grpResult.TabIndex = 2
        Me.grpResult.TabStop = False
        Me.grpResult.Text = "Result"
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(65, 36)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(90, 13)
        Me.lblName.TabIndex = 3
        Me.lblName.Text = "Name of new set:"
        '
        'tbName
        '
        Me.tbName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbName.Location = New System.Drawing.Point(161, 32)
        Me.tbName.Name = "tbName"
        Me.tbName.Size = New System.Drawing.Size(385, 20)
        Me.tbName.TabIndex = 2
        Me.tbName.Text = "..."
        '
        'pnlColor
        '
        Me.pnlColor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.pnlColor.Location = New System.Drawing.Point(27, 27)
        Me.pnlColor.Name = "pnlColor"
        Me.pnlColor.Size = New System.Drawing.Size(30, 30)
        Me.pnlColor.TabIndex = 0
        '
        'btnPreview
        '
        Me.btnPreview.Location = New System.Drawing.Point(552, 32)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(69, 21)
        Me.btnPreview.TabIndex = 5
        Me.btnPreview.Text = "Preview"
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'dlgSetCombiner
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(652, 373)
        Me.Controls.Add(Me.TableLayoutPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(430, 250)
        Me.Name = "dlgSetCombiner"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Combine two sets"
        Me.TableLayoutPanel.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.grpResult.ResumeLayout(False)
        Me.grpResult.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpResult As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rbOr As System.Windows.Forms.RadioButton
    Friend WithEvents rbAnd As System.Windows.Forms.RadioButton
    Friend WithEvents rbNot As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents grpSet1 As GroupBox
    Friend WithEvents grpSet2 As GroupBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents pnlColor As System.Windows.Forms.Panel
    Friend WithEvents btnPreview As System.Windows.Forms.Button
End Class
