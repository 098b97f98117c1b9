<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageOverviewExport
    Inherits SolraVik.GUI.FileDialogControlBase

    'Control overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.nupTargetWidth = New System.Windows.Forms.NumericUpDown()
        Me.chkTargetWidth = New System.Windows.Forms.CheckBox()
        Me.chkShowScaleBar = New System.Windows.Forms.CheckBox()
        Me.chkShowParticleId = New System.Windows.Forms.CheckBox()
        Me.grpOptions.SuspendLayout()
        CType(Me.nupTargetWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpOptions
        '
        Me.grpOptions.Controls.Add(Me.chkShowParticleId)
        Me.grpOptions.Controls.Add(Me.nupTargetWidth)
        Me.grpOptions.Controls.Add(Me.chkTargetWidth)
        Me.grpOptions.Controls.Add(Me.chkShowScaleBar)
        Me.grpOptions.Location = New System.Drawing.Point(92, 3)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(361, 49)
        Me.grpOptions.TabIndex = 1
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'nupTargetWidth
        '
        Me.nupTargetWidth.Location = New System.Drawing.Point(279, 19)
        Me.nupTargetWidth.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nupTargetWidth.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nupTargetWidth.Name = "nupTargetWidth"
        Me.nupTargetWidth.Size = New System.Drawing.Size(76, 20)
        Me.nupTargetWidth.TabIndex = 2
        Me.nupTargetWidth.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'chkTargetWidth
        '
        Me.chkTargetWidth.AutoSize = True
        Me.chkTargetWidth.Location = New System.Drawing.Point(161, 20)
        Me.chkTargetWidth.Name = "chkTargetWidth"
        Me.chkTargetWidth.Size = New System.Drawing.Size(107, 17)
        Me.chkTargetWidth.TabIndex = 1
        Me.chkTargetWidth.Text = "Set Target Width"
        Me.chkTargetWidth.UseVisualStyleBackColor = True
        '
        'chkShowScaleBar
        '
        Me.chkShowScaleBar.AutoSize = True
        Me.chkShowScaleBar.Location = New System.Drawing.Point(6, 20)
        Me.chkShowScaleBar.Name = "chkShowScaleBar"
        Me.chkShowScaleBar.Size = New System.Drawing.Size(71, 17)
        Me.chkShowScaleBar.TabIndex = 0
        Me.chkShowScaleBar.Text = "Scale bar"
        Me.chkShowScaleBar.UseVisualStyleBackColor = True
        '
        'chkShowParticleId
        '
        Me.chkShowParticleId.AutoSize = True
        Me.chkShowParticleId.Location = New System.Drawing.Point(83, 20)
        Me.chkShowParticleId.Name = "chkShowParticleId"
        Me.chkShowParticleId.Size = New System.Drawing.Size(72, 17)
        Me.chkShowParticleId.TabIndex = 3
        Me.chkShowParticleId.Text = "Particle id"
        Me.chkShowParticleId.UseVisualStyleBackColor = True
        '
        'ImageOverviewExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpOptions)
        Me.FileDlgDefaultExt = "png"
        Me.FileDlgDefaultViewMode = SolraVik.Win32Types.FolderViewMode.Defaultm
        Me.FileDlgStartLocation = SolraVik.GUI.AddonWindowLocation.Bottom
        Me.FileDlgType = SolraVik.Win32Types.FileDialogType.OpenFileDlg
        Me.Name = "ImageOverviewExport"
        Me.Size = New System.Drawing.Size(555, 61)
        Me.grpOptions.ResumeLayout(False)
        Me.grpOptions.PerformLayout()
        CType(Me.nupTargetWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grpOptions As System.Windows.Forms.GroupBox
    Public WithEvents chkShowScaleBar As System.Windows.Forms.CheckBox
    Public WithEvents nupTargetWidth As System.Windows.Forms.NumericUpDown
    Public WithEvents chkTargetWidth As System.Windows.Forms.CheckBox
    Public WithEvents chkShowParticleId As System.Windows.Forms.CheckBox

End Class
