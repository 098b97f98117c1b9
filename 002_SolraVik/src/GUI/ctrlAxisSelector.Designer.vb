Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlAxisSelector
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
        Me.tableLayout1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkRatio = New System.Windows.Forms.CheckBox()
        Me.chkLog = New System.Windows.Forms.CheckBox()
        Me.lblDivision = New System.Windows.Forms.Label()
        Me.tableLayout1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tableLayout1
        '
        Me.tableLayout1.ColumnCount = 1
        Me.tableLayout1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayout1.Controls.Add(Me.TableLayoutPanel2, 0, 3)
        Me.tableLayout1.Controls.Add(Me.lblDivision, 0, 1)
        Me.tableLayout1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tableLayout1.Location = New System.Drawing.Point(0, 0)
        Me.tableLayout1.MinimumSize = New System.Drawing.Size(200, 100)
        Me.tableLayout1.Name = "tableLayout1"
        Me.tableLayout1.RowCount = 4
        Me.tableLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tableLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.tableLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 0.0!))
        Me.tableLayout1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tableLayout1.Size = New System.Drawing.Size(790, 417)
        Me.tableLayout1.TabIndex = 4
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.chkRatio, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.chkLog, 1, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 390)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(784, 24)
        Me.TableLayoutPanel2.TabIndex = 3
        '
        'chkRatio
        '
        Me.chkRatio.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkRatio.AutoSize = True
        Me.chkRatio.Location = New System.Drawing.Point(3, 3)
        Me.chkRatio.Name = "chkRatio"
        Me.chkRatio.Size = New System.Drawing.Size(51, 17)
        Me.chkRatio.TabIndex = 3
        Me.chkRatio.Text = "Ratio"
        Me.chkRatio.UseVisualStyleBackColor = True
        '
        'chkLog
        '
        Me.chkLog.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkLog.AutoSize = True
        Me.chkLog.Checked = True
        Me.chkLog.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLog.Location = New System.Drawing.Point(395, 3)
        Me.chkLog.Name = "chkLog"
        Me.chkLog.Size = New System.Drawing.Size(65, 17)
        Me.chkLog.TabIndex = 3
        Me.chkLog.Text = "Log axis"
        Me.chkLog.UseVisualStyleBackColor = True
        '
        'lblDivision
        '
        Me.lblDivision.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblDivision.AutoSize = True
        Me.lblDivision.Location = New System.Drawing.Point(306, 379)
        Me.lblDivision.Name = "lblDivision"
        Me.lblDivision.Size = New System.Drawing.Size(178, 8)
        Me.lblDivision.TabIndex = 3
        Me.lblDivision.Text = "---------------------------------------------------------"
        Me.lblDivision.Visible = False
        '
        'ctrlAxisSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tableLayout1)
        Me.Name = "ctrlAxisSelector"
        Me.Size = New System.Drawing.Size(790, 417)
        Me.tableLayout1.ResumeLayout(False)
        Me.tableLayout1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tableLayout1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkRatio As System.Windows.Forms.CheckBox
    Friend WithEvents chkLog As System.Windows.Forms.CheckBox
    Friend WithEvents lblDivision As System.Windows.Forms.Label
End Class
End Namespace
