<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLoadDataFiles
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
        Me.btnYes = New System.Windows.Forms.Button()
        Me.btnNo = New System.Windows.Forms.Button()
        Me.chkRememberMyChoice = New System.Windows.Forms.CheckBox()
        Me.lblLoadQuestion = New System.Windows.Forms.Label()
        Me.lblLastTimeMessage = New System.Windows.Forms.Label()
        Me.tbFileNames = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnYes
        '
        Me.btnYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnYes.Location = New System.Drawing.Point(303, 3)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(75, 23)
        Me.btnYes.TabIndex = 0
        Me.btnYes.Text = "Yes"
        Me.btnYes.UseVisualStyleBackColor = True
        '
        'btnNo
        '
        Me.btnNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnNo.Location = New System.Drawing.Point(384, 3)
        Me.btnNo.Name = "btnNo"
        Me.btnNo.Size = New System.Drawing.Size(75, 23)
        Me.btnNo.TabIndex = 1
        Me.btnNo.Text = "No"
        Me.btnNo.UseVisualStyleBackColor = True
        '
        'chkRememberMyChoice
        '
        Me.chkRememberMyChoice.AutoSize = True
        Me.chkRememberMyChoice.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkRememberMyChoice.Location = New System.Drawing.Point(3, 208)
        Me.chkRememberMyChoice.Name = "chkRememberMyChoice"
        Me.chkRememberMyChoice.Size = New System.Drawing.Size(462, 17)
        Me.chkRememberMyChoice.TabIndex = 2
        Me.chkRememberMyChoice.Text = "Remember my choice"
        Me.chkRememberMyChoice.UseVisualStyleBackColor = True
        '
        'lblLoadQuestion
        '
        Me.lblLoadQuestion.Location = New System.Drawing.Point(3, 186)
        Me.lblLoadQuestion.Name = "lblLoadQuestion"
        Me.lblLoadQuestion.Size = New System.Drawing.Size(462, 19)
        Me.lblLoadQuestion.TabIndex = 3
        Me.lblLoadQuestion.Text = "Do you want to load these files now?"
        '
        'lblLastTimeMessage
        '
        Me.lblLastTimeMessage.AutoSize = True
        Me.lblLastTimeMessage.Location = New System.Drawing.Point(3, 0)
        Me.lblLastTimeMessage.Name = "lblLastTimeMessage"
        Me.lblLastTimeMessage.Size = New System.Drawing.Size(298, 13)
        Me.lblLastTimeMessage.TabIndex = 4
        Me.lblLastTimeMessage.Text = "The last time CytoClus was used the following files were open:"
        '
        'tbFileNames
        '
        Me.tbFileNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbFileNames.Location = New System.Drawing.Point(3, 16)
        Me.tbFileNames.Multiline = True
        Me.tbFileNames.Name = "tbFileNames"
        Me.tbFileNames.ReadOnly = True
        Me.tbFileNames.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbFileNames.Size = New System.Drawing.Size(462, 167)
        Me.tbFileNames.TabIndex = 5
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblLoadQuestion, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkRememberMyChoice, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.tbFileNames, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblLastTimeMessage, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.FlowLayoutPanel1, 0, 4)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 5
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(468, 259)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FlowLayoutPanel1.Controls.Add(Me.btnNo)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnYes)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 231)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(462, 25)
        Me.FlowLayoutPanel1.TabIndex = 6
        '
        'dlgLoadDataFiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(468, 259)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "dlgLoadDataFiles"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Load data files?"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnYes As Windows.Forms.Button
    Friend WithEvents btnNo As Windows.Forms.Button
    Friend WithEvents chkRememberMyChoice As Windows.Forms.CheckBox
    Friend WithEvents lblLoadQuestion As Windows.Forms.Label
    Friend WithEvents lblLastTimeMessage As Windows.Forms.Label
    Friend WithEvents tbFileNames As Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As Windows.Forms.TableLayoutPanel
    Friend WithEvents FlowLayoutPanel1 As Windows.Forms.FlowLayoutPanel
End Class
