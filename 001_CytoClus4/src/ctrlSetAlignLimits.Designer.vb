<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlSetAlignLimits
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
        Me.numUpper = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numLower = New System.Windows.Forms.NumericUpDown()
        CType(Me.numUpper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLower, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'numUpper
        '
        Me.numUpper.DecimalPlaces = 2
        Me.numUpper.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numUpper.Location = New System.Drawing.Point(98, 19)
        Me.numUpper.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numUpper.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numUpper.Name = "numUpper"
        Me.numUpper.Size = New System.Drawing.Size(83, 20)
        Me.numUpper.TabIndex = 9
        Me.numUpper.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(95, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Upper tolerance:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Lower tolerance:"
        '
        'numLower
        '
        Me.numLower.DecimalPlaces = 2
        Me.numLower.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numLower.Location = New System.Drawing.Point(6, 19)
        Me.numLower.Maximum = New Decimal(New Integer() {99, 0, 0, 131072})
        Me.numLower.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.numLower.Name = "numLower"
        Me.numLower.Size = New System.Drawing.Size(83, 20)
        Me.numLower.TabIndex = 6
        Me.numLower.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'ctrlSetAlignLimits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.numUpper)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numLower)
        Me.Name = "ctrlSetAlignLimits"
        Me.Size = New System.Drawing.Size(190, 53)
        CType(Me.numUpper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLower, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents numUpper As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numLower As System.Windows.Forms.NumericUpDown

End Class
