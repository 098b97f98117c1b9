<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageExport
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
        Me.grpSave = New System.Windows.Forms.GroupBox()
        Me.chkSaveBackground = New System.Windows.Forms.CheckBox()
        Me.chkSavePulsePlot = New System.Windows.Forms.CheckBox()
        Me.chkSaveCropped = New System.Windows.Forms.CheckBox()
        Me.chkSaveOriginal = New System.Windows.Forms.CheckBox()
        Me.grpShow = New System.Windows.Forms.GroupBox()
        Me.chkShowScaleBar = New System.Windows.Forms.CheckBox()
        Me.chkShowParticleId = New System.Windows.Forms.CheckBox()
        Me.grpSave.SuspendLayout()
        Me.grpShow.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSave
        '
        Me.grpSave.Controls.Add(Me.chkSaveBackground)
        Me.grpSave.Controls.Add(Me.chkSavePulsePlot)
        Me.grpSave.Controls.Add(Me.chkSaveCropped)
        Me.grpSave.Controls.Add(Me.chkSaveOriginal)
        Me.grpSave.Location = New System.Drawing.Point(99, 3)
        Me.grpSave.Name = "grpSave"
        Me.grpSave.Size = New System.Drawing.Size(239, 68)
        Me.grpSave.TabIndex = 0
        Me.grpSave.TabStop = False
        Me.grpSave.Text = "Save"
        '
        'chkSaveBackground
        '
        Me.chkSaveBackground.AutoSize = True
        Me.chkSaveBackground.Location = New System.Drawing.Point(118, 43)
        Me.chkSaveBackground.Name = "chkSaveBackground"
        Me.chkSaveBackground.Size = New System.Drawing.Size(116, 17)
        Me.chkSaveBackground.TabIndex = 3
        Me.chkSaveBackground.Text = "Background Image"
        Me.chkSaveBackground.UseVisualStyleBackColor = True
        '
        'chkSavePulsePlot
        '
        Me.chkSavePulsePlot.AutoSize = True
        Me.chkSavePulsePlot.Location = New System.Drawing.Point(118, 20)
        Me.chkSavePulsePlot.Name = "chkSavePulsePlot"
        Me.chkSavePulsePlot.Size = New System.Drawing.Size(73, 17)
        Me.chkSavePulsePlot.TabIndex = 2
        Me.chkSavePulsePlot.Text = "Pulse Plot"
        Me.chkSavePulsePlot.UseVisualStyleBackColor = True
        '
        'chkSaveCropped
        '
        Me.chkSaveCropped.AutoSize = True
        Me.chkSaveCropped.Location = New System.Drawing.Point(7, 43)
        Me.chkSaveCropped.Name = "chkSaveCropped"
        Me.chkSaveCropped.Size = New System.Drawing.Size(66, 17)
        Me.chkSaveCropped.TabIndex = 1
        Me.chkSaveCropped.Text = "Cropped"
        Me.chkSaveCropped.UseVisualStyleBackColor = True
        '
        'chkSaveOriginal
        '
        Me.chkSaveOriginal.AutoSize = True
        Me.chkSaveOriginal.Location = New System.Drawing.Point(7, 20)
        Me.chkSaveOriginal.Name = "chkSaveOriginal"
        Me.chkSaveOriginal.Size = New System.Drawing.Size(61, 17)
        Me.chkSaveOriginal.TabIndex = 0
        Me.chkSaveOriginal.Text = "Original"
        Me.chkSaveOriginal.UseVisualStyleBackColor = True
        '
        'grpShow
        '
        Me.grpShow.Controls.Add(Me.chkShowParticleId)
        Me.grpShow.Controls.Add(Me.chkShowScaleBar)
        Me.grpShow.Location = New System.Drawing.Point(344, 3)
        Me.grpShow.Name = "grpShow"
        Me.grpShow.Size = New System.Drawing.Size(96, 68)
        Me.grpShow.TabIndex = 1
        Me.grpShow.TabStop = False
        Me.grpShow.Text = "Show"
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
        Me.chkShowParticleId.Location = New System.Drawing.Point(6, 43)
        Me.chkShowParticleId.Name = "chkShowParticleId"
        Me.chkShowParticleId.Size = New System.Drawing.Size(72, 17)
        Me.chkShowParticleId.TabIndex = 1
        Me.chkShowParticleId.Text = "Particle id"
        Me.chkShowParticleId.UseVisualStyleBackColor = True
        '
        'ImageExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpShow)
        Me.Controls.Add(Me.grpSave)
        Me.FileDlgDefaultExt = "png"
        Me.FileDlgDefaultViewMode = SolraVik.Win32Types.FolderViewMode.Defaultm
        Me.FileDlgStartLocation = SolraVik.GUI.AddonWindowLocation.Bottom
        Me.FileDlgType = SolraVik.Win32Types.FileDialogType.OpenFileDlg
        Me.Name = "ImageExport"
        Me.Size = New System.Drawing.Size(555, 76)
        Me.grpSave.ResumeLayout(False)
        Me.grpSave.PerformLayout()
        Me.grpShow.ResumeLayout(False)
        Me.grpShow.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grpSave As System.Windows.Forms.GroupBox
    Public WithEvents chkSavePulsePlot As System.Windows.Forms.CheckBox
    Public WithEvents chkSaveCropped As System.Windows.Forms.CheckBox
    Public WithEvents chkSaveOriginal As System.Windows.Forms.CheckBox
    Public WithEvents grpShow As System.Windows.Forms.GroupBox
    Public WithEvents chkShowScaleBar As System.Windows.Forms.CheckBox
    Public WithEvents chkSaveBackground As System.Windows.Forms.CheckBox
    Public WithEvents chkShowParticleId As System.Windows.Forms.CheckBox

End Class
