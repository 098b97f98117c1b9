<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdaterDialog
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
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtNotes = New System.Windows.Forms.TextBox()
        Me.rdInstall = New System.Windows.Forms.RadioButton()
        Me.rdLater = New System.Windows.Forms.RadioButton()
        Me.rdNotThisVersion = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(150, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "A new version is available."
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(12, 29)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.ReadOnly = True
        Me.txtNotes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtNotes.Size = New System.Drawing.Size(484, 250)
        Me.txtNotes.TabIndex = 1
        '
        'rdInstall
        '
        Me.rdInstall.AutoSize = True
        Me.rdInstall.Checked = True
        Me.rdInstall.Location = New System.Drawing.Point(12, 289)
        Me.rdInstall.Name = "rdInstall"
        Me.rdInstall.Size = New System.Drawing.Size(120, 17)
        Me.rdInstall.TabIndex = 2
        Me.rdInstall.TabStop = True
        Me.rdInstall.Text = "Install the new version now"
        Me.rdInstall.UseVisualStyleBackColor = True
        '
        'rdLater
        '
        Me.rdLater.AutoSize = True
        Me.rdLater.Location = New System.Drawing.Point(12, 312)
        Me.rdLater.Name = "rdLater"
        Me.rdLater.Size = New System.Drawing.Size(120, 17)
        Me.rdLater.TabIndex = 3
        Me.rdLater.Text = "Remind me later"
        Me.rdLater.UseVisualStyleBackColor = True
        '
        'rdNotThisVersion
        '
        Me.rdNotThisVersion.AutoSize = True
        Me.rdNotThisVersion.Location = New System.Drawing.Point(12, 335)
        Me.rdNotThisVersion.Name = "rdNotThisVersion"
        Me.rdNotThisVersion.Size = New System.Drawing.Size(120, 17)
        Me.rdNotThisVersion.TabIndex = 4
        Me.rdNotThisVersion.Text = "Skip this version"
        Me.rdNotThisVersion.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(340, 362)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(421, 362)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'UpdaterDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(509, 397)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.rdNotThisVersion)
        Me.Controls.Add(Me.rdLater)
        Me.Controls.Add(Me.rdInstall)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.lblTitle)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdaterDialog"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Update Available"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents rdInstall As System.Windows.Forms.RadioButton
    Friend WithEvents rdLater As System.Windows.Forms.RadioButton
    Friend WithEvents rdNotThisVersion As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
