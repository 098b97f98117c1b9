Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomForm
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
        Me.PanelFormControls = New System.Windows.Forms.Panel()
        Me.TableLayoutPanelFormText = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelForm = New System.Windows.Forms.Label()
        Me.TableLayoutPanelControlBox = New System.Windows.Forms.TableLayoutPanel()
        Me.ButtonFormMaximize = New System.Windows.Forms.Button()
        Me.ButtonFormUndock = New System.Windows.Forms.Button()
        Me.ButtonFormClose = New System.Windows.Forms.Button()
        Me.PanelForm = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelFormControls.SuspendLayout()
        Me.TableLayoutPanelFormText.SuspendLayout()
        Me.TableLayoutPanelControlBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelFormControls
        '
        Me.PanelFormControls.BackColor = System.Drawing.Color.DimGray
        Me.PanelFormControls.Controls.Add(Me.TableLayoutPanelFormText)
        Me.PanelFormControls.Controls.Add(Me.TableLayoutPanelControlBox)
        Me.PanelFormControls.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelFormControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelFormControls.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelFormControls.Name = "PanelFormControls"
        Me.PanelFormControls.Size = New System.Drawing.Size(284, 15)
        Me.PanelFormControls.TabIndex = 0
        '
        'TableLayoutPanelFormText
        '
        Me.TableLayoutPanelFormText.AutoSize = True
        Me.TableLayoutPanelFormText.ColumnCount = 2
        Me.TableLayoutPanelFormText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanelFormText.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelFormText.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanelFormText.Controls.Add(Me.LabelForm, 1, 0)
        Me.TableLayoutPanelFormText.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableLayoutPanelFormText.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelFormText.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelFormText.Name = "TableLayoutPanelFormText"
        Me.TableLayoutPanelFormText.RowCount = 1
        Me.TableLayoutPanelFormText.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelFormText.Size = New System.Drawing.Size(26, 15)
        Me.TableLayoutPanelFormText.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Image = My.Resources.Resources._125
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 15)
        Me.Label1.TabIndex = 0
        '
        'LabelForm
        '
        Me.LabelForm.AutoSize = True
        Me.LabelForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelForm.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelForm.Location = New System.Drawing.Point(23, 0)
        Me.LabelForm.Name = "LabelForm"
        Me.LabelForm.Size = New System.Drawing.Size(1, 15)
        Me.LabelForm.TabIndex = 1
        Me.LabelForm.Text = Me.Text
        Me.LabelForm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanelControlBox
        '
        Me.TableLayoutPanelControlBox.ColumnCount = 3
        Me.TableLayoutPanelControlBox.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanelControlBox.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanelControlBox.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanelControlBox.Controls.Add(Me.ButtonFormMaximize, 0, 0)
        Me.TableLayoutPanelControlBox.Controls.Add(Me.ButtonFormUndock, 0, 0)
        Me.TableLayoutPanelControlBox.Controls.Add(Me.ButtonFormClose, 2, 0)
        Me.TableLayoutPanelControlBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.TableLayoutPanelControlBox.Location = New System.Drawing.Point(231, 0)
        Me.TableLayoutPanelControlBox.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanelControlBox.Name = "TableLayoutPanelControlBox"
        Me.TableLayoutPanelControlBox.RowCount = 1
        Me.TableLayoutPanelControlBox.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelControlBox.Size = New System.Drawing.Size(53, 15)
        Me.TableLayoutPanelControlBox.TabIndex = 0
        '
        'ButtonFormMaximize
        '
        Me.ButtonFormMaximize.BackColor = System.Drawing.Color.DimGray
        Me.ButtonFormMaximize.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonFormMaximize.Image = My.Resources.Resources.Maximize2
        Me.ButtonFormMaximize.Location = New System.Drawing.Point(18, 1)
        Me.ButtonFormMaximize.Margin = New System.Windows.Forms.Padding(1)
        Me.ButtonFormMaximize.Name = "ButtonFormMaximize"
        Me.ButtonFormMaximize.Size = New System.Drawing.Size(15, 13)
        Me.ButtonFormMaximize.TabIndex = 2
        Me.ButtonFormMaximize.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ButtonFormMaximize, "Maximize/restore")
        Me.ButtonFormMaximize.UseVisualStyleBackColor = False
        '
        'ButtonFormUndock
        '
        Me.ButtonFormUndock.BackColor = System.Drawing.Color.DimGray
        Me.ButtonFormUndock.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonFormUndock.Image = My.Resources.Resources.Dock
        Me.ButtonFormUndock.Location = New System.Drawing.Point(1, 1)
        Me.ButtonFormUndock.Margin = New System.Windows.Forms.Padding(1)
        Me.ButtonFormUndock.Name = "ButtonFormUndock"
        Me.ButtonFormUndock.Size = New System.Drawing.Size(15, 13)
        Me.ButtonFormUndock.TabIndex = 1
        Me.ButtonFormUndock.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ButtonFormUndock, "Dock/Undock")
        Me.ButtonFormUndock.UseVisualStyleBackColor = False
        '
        'ButtonFormClose
        '
        Me.ButtonFormClose.BackColor = System.Drawing.Color.DimGray
        Me.ButtonFormClose.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonFormClose.Image = My.Resources.Resources.Close
        Me.ButtonFormClose.Location = New System.Drawing.Point(35, 1)
        Me.ButtonFormClose.Margin = New System.Windows.Forms.Padding(1)
        Me.ButtonFormClose.Name = "ButtonFormClose"
        Me.ButtonFormClose.Size = New System.Drawing.Size(17, 13)
        Me.ButtonFormClose.TabIndex = 0
        Me.ButtonFormClose.TabStop = False
        Me.ToolTip1.SetToolTip(Me.ButtonFormClose, "Close")
        Me.ButtonFormClose.UseVisualStyleBackColor = False
        '
        'PanelForm
        '
        Me.PanelForm.BackColor = System.Drawing.Color.Transparent
        Me.PanelForm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelForm.Location = New System.Drawing.Point(0, 15)
        Me.PanelForm.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelForm.Name = "PanelForm"
        Me.PanelForm.Size = New System.Drawing.Size(284, 247)
        Me.PanelForm.TabIndex = 1
        '
        'CustomForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.PanelForm)
        Me.Controls.Add(Me.PanelFormControls)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimizeBox = False
        Me.Name = "CustomForm"
        Me.Text = "CustomForm"
        Me.PanelFormControls.ResumeLayout(False)
        Me.PanelFormControls.PerformLayout()
        Me.TableLayoutPanelFormText.ResumeLayout(False)
        Me.TableLayoutPanelFormText.PerformLayout()
        Me.TableLayoutPanelControlBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents PanelFormControls As Panel
    Private WithEvents TableLayoutPanelControlBox As TableLayoutPanel
    Friend WithEvents ButtonFormClose As Button
    Protected WithEvents PanelForm As Panel
    Friend WithEvents ButtonFormUndock As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents LabelForm As Label
    Friend WithEvents TableLayoutPanelFormText As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents ButtonFormMaximize As Button
End Class
End Namespace
