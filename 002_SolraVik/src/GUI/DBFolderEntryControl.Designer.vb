Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBFolderEntryControl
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBoxIncludeSubFolders = New System.Windows.Forms.CheckBox()
        Me.LabelNSubFolders = New System.Windows.Forms.Label()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.ButtonDelete = New System.Windows.Forms.Button()
        Me.CheckBoxEnableFolder = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 6
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBoxEnableFolder, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CheckBoxIncludeSubFolders, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelNSubFolders, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelName, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ButtonDelete, 5, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(343, 26)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(225, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 26)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Files"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckBoxIncludeSubFolders
        '
        Me.CheckBoxIncludeSubFolders.AutoSize = True
        Me.CheckBoxIncludeSubFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxIncludeSubFolders.Location = New System.Drawing.Point(114, 3)
        Me.CheckBoxIncludeSubFolders.Name = "CheckBoxIncludeSubFolders"
        Me.CheckBoxIncludeSubFolders.Size = New System.Drawing.Size(16, 20)
        Me.CheckBoxIncludeSubFolders.TabIndex = 6
        Me.CheckBoxIncludeSubFolders.UseVisualStyleBackColor = True
        '
        'LabelNSubFolders
        '
        Me.LabelNSubFolders.AutoSize = True
        Me.LabelNSubFolders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelNSubFolders.Location = New System.Drawing.Point(136, 0)
        Me.LabelNSubFolders.Name = "LabelNSubFolders"
        Me.LabelNSubFolders.Size = New System.Drawing.Size(83, 26)
        Me.LabelNSubFolders.TabIndex = 2
        Me.LabelNSubFolders.Text = "Subfolders"
        Me.LabelNSubFolders.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelName.Location = New System.Drawing.Point(25, 0)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(83, 26)
        Me.LabelName.TabIndex = 1
        Me.LabelName.Text = "Name"
        Me.LabelName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonDelete
        '
        Me.ButtonDelete.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ButtonDelete.Image = My.Resources.Resources.DeleteHS
        Me.ButtonDelete.Location = New System.Drawing.Point(315, 3)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(25, 20)
        Me.ButtonDelete.TabIndex = 4
        Me.ButtonDelete.UseVisualStyleBackColor = True
        '
        'CheckBoxEnableFolder
        '
        Me.CheckBoxEnableFolder.AutoSize = True
        Me.CheckBoxEnableFolder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CheckBoxEnableFolder.Location = New System.Drawing.Point(3, 3)
        Me.CheckBoxEnableFolder.Name = "CheckBoxEnableFolder"
        Me.CheckBoxEnableFolder.Size = New System.Drawing.Size(16, 20)
        Me.CheckBoxEnableFolder.TabIndex = 8
        Me.CheckBoxEnableFolder.UseVisualStyleBackColor = True
        '
        'DBFolderEntryControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximumSize = New System.Drawing.Size(600, 75)
        Me.MinimumSize = New System.Drawing.Size(10, 28)
        Me.Name = "DBFolderEntryControl"
        Me.Size = New System.Drawing.Size(343, 26)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelNSubFolders As System.Windows.Forms.Label
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents CheckBoxIncludeSubFolders As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents CheckBoxEnableFolder As CheckBox
End Class
End Namespace
