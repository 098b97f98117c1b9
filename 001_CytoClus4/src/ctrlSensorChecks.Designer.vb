<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlSensorChecks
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
        Me.checksGridView = New System.Windows.Forms.DataGridView()
        Me.colText = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCheck = New System.Windows.Forms.DataGridViewImageColumn()
        CType(Me.checksGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'checksGridView
        '
        Me.checksGridView.AllowUserToAddRows = False
        Me.checksGridView.AllowUserToDeleteRows = False
        Me.checksGridView.AllowUserToResizeColumns = False
        Me.checksGridView.AllowUserToResizeRows = False
        Me.checksGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.checksGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.checksGridView.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.checksGridView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.checksGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.checksGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colText, Me.colCheck})
        Me.checksGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.checksGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.checksGridView.Location = New System.Drawing.Point(0, 0)
        Me.checksGridView.Name = "checksGridView"
        Me.checksGridView.ReadOnly = True
        Me.checksGridView.RowHeadersVisible = False
        Me.checksGridView.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.checksGridView.Size = New System.Drawing.Size(266, 249)
        Me.checksGridView.TabIndex = 0
        '
        'colText
        '
        Me.colText.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colText.FillWeight = 167.5127!
        Me.colText.HeaderText = "Test"
        Me.colText.Name = "colText"
        Me.colText.ReadOnly = True
        Me.colText.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'colCheck
        '
        Me.colCheck.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.colCheck.FillWeight = 32.48731!
        Me.colCheck.HeaderText = "Ok?"
        Me.colCheck.MinimumWidth = 32
        Me.colCheck.Name = "colCheck"
        Me.colCheck.ReadOnly = True
        Me.colCheck.Width = 33
        '
        'ctrlSensorChecks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.checksGridView)
        Me.Name = "ctrlSensorChecks"
        Me.Size = New System.Drawing.Size(266, 249)
        CType(Me.checksGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents checksGridView As System.Windows.Forms.DataGridView
    Friend WithEvents colText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCheck As System.Windows.Forms.DataGridViewImageColumn
End Class
