<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgLongJob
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
        Me.JobProgress = New System.Windows.Forms.ProgressBar()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.tbLog = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.jobWorker = New System.ComponentModel.BackgroundWorker()
        Me.tblMain = New System.Windows.Forms.TableLayoutPanel()
        Me.tblOkCancel = New System.Windows.Forms.TableLayoutPanel()
        Me.tblMain.SuspendLayout()
        Me.tblOkCancel.SuspendLayout()
        Me.SuspendLayout()
        '
        'JobProgress
        '
        Me.JobProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.JobProgress.Location = New System.Drawing.Point(8, 26)
        Me.JobProgress.Name = "JobProgress"
        Me.JobProgress.Size = New System.Drawing.Size(539, 23)
        Me.JobProgress.TabIndex = 0
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessage.Location = New System.Drawing.Point(8, 10)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(539, 13)
        Me.lblMessage.TabIndex = 1
        Me.lblMessage.Text = "Working ..."
        '
        'tbLog
        '
        Me.tbLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbLog.Location = New System.Drawing.Point(8, 55)
        Me.tbLog.Multiline = True
        Me.tbLog.Name = "tbLog"
        Me.tbLog.ReadOnly = True
        Me.tbLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbLog.Size = New System.Drawing.Size(539, 202)
        Me.tbLog.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(461, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(380, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "Done"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'jobWorker
        '
        Me.jobWorker.WorkerReportsProgress = True
        Me.jobWorker.WorkerSupportsCancellation = True
        '
        'tblMain
        '
        Me.tblMain.ColumnCount = 1
        Me.tblMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMain.Controls.Add(Me.tblOkCancel, 0, 3)
        Me.tblMain.Controls.Add(Me.lblMessage, 0, 0)
        Me.tblMain.Controls.Add(Me.JobProgress, 0, 1)
        Me.tblMain.Controls.Add(Me.tbLog, 0, 2)
        Me.tblMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblMain.Location = New System.Drawing.Point(0, 0)
        Me.tblMain.Margin = New System.Windows.Forms.Padding(5, 10, 5, 10)
        Me.tblMain.MinimumSize = New System.Drawing.Size(400, 100)
        Me.tblMain.Name = "tblMain"
        Me.tblMain.Padding = New System.Windows.Forms.Padding(5, 10, 5, 5)
        Me.tblMain.RowCount = 4
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblMain.Size = New System.Drawing.Size(555, 300)
        Me.tblMain.TabIndex = 5
        '
        'tblOkCancel
        '
        Me.tblOkCancel.ColumnCount = 3
        Me.tblOkCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblOkCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tblOkCancel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tblOkCancel.Controls.Add(Me.btnCancel, 2, 0)
        Me.tblOkCancel.Controls.Add(Me.btnOK, 1, 0)
        Me.tblOkCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblOkCancel.Location = New System.Drawing.Point(8, 263)
        Me.tblOkCancel.Name = "tblOkCancel"
        Me.tblOkCancel.RowCount = 1
        Me.tblOkCancel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tblOkCancel.Size = New System.Drawing.Size(539, 29)
        Me.tblOkCancel.TabIndex = 6
        '
        'dlgLongJob
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(555, 300)
        Me.ControlBox = False
        Me.Controls.Add(Me.tblMain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "dlgLongJob"
        Me.Text = "Working ..."
        Me.tblMain.ResumeLayout(False)
        Me.tblMain.PerformLayout()
        Me.tblOkCancel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents JobProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents tbLog As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents jobWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents tblMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tblOkCancel As System.Windows.Forms.TableLayoutPanel
End Class
