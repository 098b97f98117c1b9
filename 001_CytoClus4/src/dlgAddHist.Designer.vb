<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAddHist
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
        Me.tblMain = New System.Windows.Forms.TableLayoutPanel()
        Me.tblLeft = New System.Windows.Forms.TableLayoutPanel()
        Me.grpAxis = New System.Windows.Forms.GroupBox()
        Me.grpOptions = New System.Windows.Forms.GroupBox()
        Me.tblOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.lblBins = New System.Windows.Forms.Label()
        Me.nudBins = New System.Windows.Forms.NumericUpDown()
        Me.chkLogScale = New System.Windows.Forms.CheckBox()
        Me.chkCumulative = New System.Windows.Forms.CheckBox()
        Me.chkNormal = New System.Windows.Forms.CheckBox()
        Me.chkThreeSigma = New System.Windows.Forms.CheckBox()
        Me.tblButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.tblMain.SuspendLayout()
        Me.tblLeft.SuspendLayout()
        Me.grpOptions.SuspendLayout()
        Me.tblOptions.SuspendLayout()
        CType(Me.nudBins, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tblMain
        '
        Me.tblMain.ColumnCount = 2
        Me.tblMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.tblMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMain.Controls.Add(Me.tblLeft, 0, 0)
        Me.tblMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblMain.Location = New System.Drawing.Point(0, 0)
        Me.tblMain.Name = "tblMain"
        Me.tblMain.RowCount = 1
        Me.tblMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMain.Size = New System.Drawing.Size(776, 461)
        Me.tblMain.TabIndex = 0
        '
        'tblLeft
        '
        Me.tblLeft.ColumnCount = 1
        Me.tblLeft.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLeft.Controls.Add(Me.grpAxis, 0, 0)
        Me.tblLeft.Controls.Add(Me.grpOptions, 0, 1)
        Me.tblLeft.Controls.Add(Me.tblButtons, 0, 2)
        Me.tblLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblLeft.Location = New System.Drawing.Point(3, 3)
        Me.tblLeft.Name = "tblLeft"
        Me.tblLeft.RowCount = 3
        Me.tblLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.tblLeft.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.tblLeft.Size = New System.Drawing.Size(294, 455)
        Me.tblLeft.TabIndex = 0
        '
        'grpAxis
        '
        Me.grpAxis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpAxis.Location = New System.Drawing.Point(3, 3)
        Me.grpAxis.Name = "grpAxis"
        Me.grpAxis.Size = New System.Drawing.Size(288, 264)
        Me.grpAxis.TabIndex = 0
        Me.grpAxis.TabStop = False
        Me.grpAxis.Text = "Axis"
        '
        'grpOptions
        '
        Me.grpOptions.Controls.Add(Me.tblOptions)
        Me.grpOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpOptions.Location = New System.Drawing.Point(3, 273)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(288, 144)
        Me.grpOptions.TabIndex = 1
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'tblOptions
        '
        Me.tblOptions.ColumnCount = 2
        Me.tblOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblOptions.Controls.Add(Me.lblBins, 0, 0)
        Me.tblOptions.Controls.Add(Me.nudBins, 1, 0)
        Me.tblOptions.Controls.Add(Me.chkLogScale, 0, 1)
        Me.tblOptions.Controls.Add(Me.chkCumulative, 0, 2)
        Me.tblOptions.Controls.Add(Me.chkNormal, 0, 3)
        Me.tblOptions.Controls.Add(Me.chkThreeSigma, 0, 4)
        Me.tblOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblOptions.Location = New System.Drawing.Point(3, 16)
        Me.tblOptions.Name = "tblOptions"
        Me.tblOptions.RowCount = 5
        Me.tblOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tblOptions.Size = New System.Drawing.Size(282, 125)
        Me.tblOptions.TabIndex = 0
        '
        'lblBins
        '
        Me.lblBins.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblBins.AutoSize = True
        Me.lblBins.Name = "lblBins"
        Me.lblBins.Text = "Number of bins"
        '
        'nudBins
        '
        Me.nudBins.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.nudBins.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.nudBins.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.nudBins.Name = "nudBins"
        Me.nudBins.Size = New System.Drawing.Size(80, 20)
        Me.nudBins.TabIndex = 0
        Me.nudBins.Value = New Decimal(New Integer() {128, 0, 0, 0})
        '
        'chkLogScale
        '
        Me.chkLogScale.AutoSize = True
        Me.tblOptions.SetColumnSpan(Me.chkLogScale, 2)
        Me.chkLogScale.Name = "chkLogScale"
        Me.chkLogScale.TabIndex = 1
        Me.chkLogScale.Text = "Logarithmic scale"
        Me.chkLogScale.UseVisualStyleBackColor = True
        '
        'chkCumulative
        '
        Me.chkCumulative.AutoSize = True
        Me.tblOptions.SetColumnSpan(Me.chkCumulative, 2)
        Me.chkCumulative.Name = "chkCumulative"
        Me.chkCumulative.TabIndex = 2
        Me.chkCumulative.Text = "Cumulative"
        Me.chkCumulative.UseVisualStyleBackColor = True
        '
        'chkNormal
        '
        Me.chkNormal.AutoSize = True
        Me.tblOptions.SetColumnSpan(Me.chkNormal, 2)
        Me.chkNormal.Name = "chkNormal"
        Me.chkNormal.TabIndex = 3
        Me.chkNormal.Text = "Overlay normal distribution"
        Me.chkNormal.UseVisualStyleBackColor = True
        '
        'chkThreeSigma
        '
        Me.chkThreeSigma.AutoSize = True
        Me.tblOptions.SetColumnSpan(Me.chkThreeSigma, 2)
        Me.chkThreeSigma.Name = "chkThreeSigma"
        Me.chkThreeSigma.TabIndex = 4
        Me.chkThreeSigma.Text = "Range of three sigma"
        Me.chkThreeSigma.UseVisualStyleBackColor = True
        '
        'tblButtons
        '
        Me.tblButtons.ColumnCount = 2
        Me.tblButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblButtons.Controls.Add(Me.btnOK, 0, 0)
        Me.tblButtons.Controls.Add(Me.btnCancel, 1, 0)
        Me.tblButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblButtons.Name = "tblButtons"
        Me.tblButtons.RowCount = 1
        Me.tblButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblButtons.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'dlgAddHist
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(776, 461)
        Me.Controls.Add(Me.tblMain)
        Me.MinimizeBox = False
        Me.Name = "dlgAddHist"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add histogram"
        Me.tblMain.ResumeLayout(False)
        Me.tblLeft.ResumeLayout(False)
        Me.grpOptions.ResumeLayout(False)
        Me.tblOptions.ResumeLayout(False)
        Me.tblOptions.PerformLayout()
        CType(Me.nudBins, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tblMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tblLeft As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpAxis As System.Windows.Forms.GroupBox
    Friend WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents tblOptions As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblBins As System.Windows.Forms.Label
    Friend WithEvents nudBins As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkLogScale As System.Windows.Forms.CheckBox
    Friend WithEvents chkCumulative As System.Windows.Forms.CheckBox
    Friend WithEvents chkNormal As System.Windows.Forms.CheckBox
    Friend WithEvents chkThreeSigma As System.Windows.Forms.CheckBox
    Friend WithEvents tblButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
