<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlPartViewPort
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
        Me.tsViewer = New System.Windows.Forms.ToolStrip()
        Me.btnPrevious = New System.Windows.Forms.ToolStripButton()
        Me.lblPosition = New System.Windows.Forms.ToolStripLabel()
        Me.btnNext = New System.Windows.Forms.ToolStripButton()
        Me.tssMark = New System.Windows.Forms.ToolStripSeparator()
        Me.btnMark = New System.Windows.Forms.ToolStripButton()
        Me.pulseGraph = New ZedGraph.ZedGraphControl()
        Me.picThumb = New System.Windows.Forms.PictureBox()
        Me.tsViewer.SuspendLayout()
        CType(Me.picThumb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tsViewer
        '
        Me.tsViewer.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsViewer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPrevious, Me.lblPosition, Me.btnNext, Me.tssMark, Me.btnMark})
        Me.tsViewer.Location = New System.Drawing.Point(0, 0)
        Me.tsViewer.Name = "tsViewer"
        Me.tsViewer.Size = New System.Drawing.Size(400, 25)
        Me.tsViewer.TabIndex = 0
        '
        'btnPrevious
        '
        Me.btnPrevious.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(23, 22)
        Me.btnPrevious.Text = "<"
        Me.btnPrevious.ToolTipText = "Previous particle of the selected set"
        '
        'lblPosition
        '
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(30, 22)
        Me.lblPosition.Text = "- / 0"
        '
        'btnNext
        '
        Me.btnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(23, 22)
        Me.btnNext.Text = ">"
        Me.btnNext.ToolTipText = "Next particle of the selected set"
        '
        'tssMark
        '
        Me.tssMark.Name = "tssMark"
        Me.tssMark.Size = New System.Drawing.Size(6, 25)
        '
        'btnMark
        '
        Me.btnMark.CheckOnClick = True
        Me.btnMark.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnMark.Name = "btnMark"
        Me.btnMark.Size = New System.Drawing.Size(38, 22)
        Me.btnMark.Text = "Mark"
        Me.btnMark.ToolTipText = "Mark this particle in the cytograms"
        '
        'pulseGraph
        '
        Me.pulseGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pulseGraph.Location = New System.Drawing.Point(0, 25)
        Me.pulseGraph.Name = "pulseGraph"
        Me.pulseGraph.ScrollGrace = 0R
        Me.pulseGraph.ScrollMaxX = 0R
        Me.pulseGraph.ScrollMaxY = 0R
        Me.pulseGraph.ScrollMaxY2 = 0R
        Me.pulseGraph.ScrollMinX = 0R
        Me.pulseGraph.ScrollMinY = 0R
        Me.pulseGraph.ScrollMinY2 = 0R
        Me.pulseGraph.Size = New System.Drawing.Size(300, 275)
        Me.pulseGraph.TabIndex = 1
        '
        'picThumb
        '
        Me.picThumb.Dock = System.Windows.Forms.DockStyle.Right
        Me.picThumb.Location = New System.Drawing.Point(300, 25)
        Me.picThumb.Name = "picThumb"
        Me.picThumb.Size = New System.Drawing.Size(100, 275)
        Me.picThumb.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picThumb.TabIndex = 2
        Me.picThumb.TabStop = False
        Me.picThumb.Visible = False
        '
        'ctrlPartViewPort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pulseGraph)
        Me.Controls.Add(Me.picThumb)
        Me.Controls.Add(Me.tsViewer)
        Me.Name = "ctrlPartViewPort"
        Me.Size = New System.Drawing.Size(400, 300)
        Me.tsViewer.ResumeLayout(False)
        Me.tsViewer.PerformLayout()
        CType(Me.picThumb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsViewer As System.Windows.Forms.ToolStrip
    Friend WithEvents btnPrevious As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblPosition As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents tssMark As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnMark As System.Windows.Forms.ToolStripButton
    Friend WithEvents pulseGraph As ZedGraph.ZedGraphControl
    Friend WithEvents picThumb As System.Windows.Forms.PictureBox
End Class
