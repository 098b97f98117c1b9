<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AxisRangePane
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tbXmin = New System.Windows.Forms.TextBox()
        Me.lblX = New System.Windows.Forms.Label()
        Me.lblY = New System.Windows.Forms.Label()
        Me.lblToX = New System.Windows.Forms.Label()
        Me.lblToY = New System.Windows.Forms.Label()
        Me.tbXmax = New System.Windows.Forms.TextBox()
        Me.tbYmin = New System.Windows.Forms.TextBox()
        Me.tbYmax = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tbXmin, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblX, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblY, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblToX, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblToY, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tbXmax, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tbYmin, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tbYmax, 3, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(181, 58)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'tbXmin
        '
        Me.tbXmin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbXmin.Location = New System.Drawing.Point(27, 4)
        Me.tbXmin.Name = "tbXmin"
        Me.tbXmin.Size = New System.Drawing.Size(60, 20)
        Me.tbXmin.TabIndex = 0
        '
        'lblX
        '
        Me.lblX.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(3, 8)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(17, 13)
        Me.lblX.TabIndex = 1
        Me.lblX.Text = "X:"
        '
        'lblY
        '
        Me.lblY.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblY.AutoSize = True
        Me.lblY.Location = New System.Drawing.Point(3, 37)
        Me.lblY.Name = "lblY"
        Me.lblY.Size = New System.Drawing.Size(17, 13)
        Me.lblY.TabIndex = 1
        Me.lblY.Text = "Y:"
        '
        'lblToX
        '
        Me.lblToX.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblToX.AutoSize = True
        Me.lblToX.Location = New System.Drawing.Point(94, 8)
        Me.lblToX.Name = "lblToX"
        Me.lblToX.Size = New System.Drawing.Size(16, 13)
        Me.lblToX.TabIndex = 2
        Me.lblToX.Text = "to"
        '
        'lblToY
        '
        Me.lblToY.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblToY.AutoSize = True
        Me.lblToY.Location = New System.Drawing.Point(94, 37)
        Me.lblToY.Name = "lblToY"
        Me.lblToY.Size = New System.Drawing.Size(16, 13)
        Me.lblToY.TabIndex = 2
        Me.lblToY.Text = "to"
        '
        'tbXmax
        '
        Me.tbXmax.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbXmax.Location = New System.Drawing.Point(118, 4)
        Me.tbXmax.Name = "tbXmax"
        Me.tbXmax.Size = New System.Drawing.Size(59, 20)
        Me.tbXmax.TabIndex = 0
        '
        'tbYmin
        '
        Me.tbYmin.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbYmin.Location = New System.Drawing.Point(27, 33)
        Me.tbYmin.Name = "tbYmin"
        Me.tbYmin.Size = New System.Drawing.Size(59, 20)
        Me.tbYmin.TabIndex = 0
        '
        'tbYmax
        '
        Me.tbYmax.AcceptsReturn = True
        Me.tbYmax.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.tbYmax.Location = New System.Drawing.Point(118, 33)
        Me.tbYmax.Name = "tbYmax"
        Me.tbYmax.Size = New System.Drawing.Size(59, 20)
        Me.tbYmax.TabIndex = 0
        '
        'AxisRangePane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "AxisRangePane"
        Me.Size = New System.Drawing.Size(181, 58)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tbXmin As System.Windows.Forms.TextBox
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblY As System.Windows.Forms.Label
    Friend WithEvents lblToX As System.Windows.Forms.Label
    Friend WithEvents lblToY As System.Windows.Forms.Label
    Friend WithEvents tbXmax As System.Windows.Forms.TextBox
    Friend WithEvents tbYmin As System.Windows.Forms.TextBox
    Friend WithEvents tbYmax As System.Windows.Forms.TextBox

End Class
