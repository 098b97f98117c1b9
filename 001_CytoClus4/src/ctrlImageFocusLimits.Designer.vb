<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlImageFocusLimits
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
        Me.nudFocusRangeMin = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudFocusRangeMax = New System.Windows.Forms.NumericUpDown()
        CType(Me.nudFocusRangeMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFocusRangeMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nudFocusRangeMin
        '
        Me.nudFocusRangeMin.DecimalPlaces = 2
        Me.nudFocusRangeMin.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudFocusRangeMin.Location = New System.Drawing.Point(84, 9)
        Me.nudFocusRangeMin.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudFocusRangeMin.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.nudFocusRangeMin.Name = "nudFocusRangeMin"
        Me.nudFocusRangeMin.Size = New System.Drawing.Size(66, 20)
        Me.nudFocusRangeMin.TabIndex = 0
        Me.nudFocusRangeMin.Value = New Decimal(New Integer() {8, 0, 0, 65536})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Focus range"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(156, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "To"
        '
        'nudFocusRangeMax
        '
        Me.nudFocusRangeMax.DecimalPlaces = 2
        Me.nudFocusRangeMax.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.nudFocusRangeMax.Location = New System.Drawing.Point(182, 9)
        Me.nudFocusRangeMax.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudFocusRangeMax.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.nudFocusRangeMax.Name = "nudFocusRangeMax"
        Me.nudFocusRangeMax.Size = New System.Drawing.Size(68, 20)
        Me.nudFocusRangeMax.TabIndex = 3
        Me.nudFocusRangeMax.Value = New Decimal(New Integer() {125, 0, 0, 131072})
        '
        'ctrlImageFocusLimits
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.nudFocusRangeMax)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudFocusRangeMin)
        Me.Name = "ctrlImageFocusLimits"
        Me.Size = New System.Drawing.Size(270, 37)
        CType(Me.nudFocusRangeMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFocusRangeMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nudFocusRangeMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudFocusRangeMax As System.Windows.Forms.NumericUpDown

End Class
