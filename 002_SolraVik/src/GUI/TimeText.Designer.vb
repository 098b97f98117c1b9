Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TimeText
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.NumericUpDownSeconds = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownMinutes = New System.Windows.Forms.NumericUpDown()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NumericUpDownSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownMinutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownSeconds, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownMinutes, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(150, 23)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'NumericUpDownSeconds
        '
        Me.NumericUpDownSeconds.AutoSize = True
        Me.NumericUpDownSeconds.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumericUpDownSeconds.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownSeconds.Location = New System.Drawing.Point(78, 3)
        Me.NumericUpDownSeconds.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NumericUpDownSeconds.Name = "NumericUpDownSeconds"
        Me.NumericUpDownSeconds.Size = New System.Drawing.Size(69, 20)
        Me.NumericUpDownSeconds.TabIndex = 1
        '
        'NumericUpDownMinutes
        '
        Me.NumericUpDownMinutes.AutoSize = True
        Me.NumericUpDownMinutes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NumericUpDownMinutes.Location = New System.Drawing.Point(3, 3)
        Me.NumericUpDownMinutes.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumericUpDownMinutes.Name = "NumericUpDownMinutes"
        Me.NumericUpDownMinutes.Size = New System.Drawing.Size(69, 20)
        Me.NumericUpDownMinutes.TabIndex = 2
        '
        'TimeText
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.MaximumSize = New System.Drawing.Size(0, 23)
        Me.MinimumSize = New System.Drawing.Size(100, 23)
        Me.Name = "TimeText"
        Me.Size = New System.Drawing.Size(150, 23)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.NumericUpDownSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownMinutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents NumericUpDownSeconds As NumericUpDown
    Friend WithEvents NumericUpDownMinutes As NumericUpDown
End Class
End Namespace
