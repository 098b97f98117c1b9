Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGPSmap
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
Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
Me.lblInfo = New System.Windows.Forms.Label()
Me.btnZoomOut = New System.Windows.Forms.Button()
Me.btnZoomIn = New System.Windows.Forms.Button()
Me.SuspendLayout()
'
'WebBrowser1
'
Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
Me.WebBrowser1.Location = New System.Drawing.Point(0, 39)
Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
Me.WebBrowser1.Name = "WebBrowser1"
Me.WebBrowser1.Size = New System.Drawing.Size(632, 425)
Me.WebBrowser1.TabIndex = 0
'
'lblInfo
'
Me.lblInfo.AutoSize = True
Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Top
Me.lblInfo.Location = New System.Drawing.Point(0, 0)
Me.lblInfo.Name = "lblInfo"
Me.lblInfo.Size = New System.Drawing.Size(114, 39)
Me.lblInfo.TabIndex = 1
Me.lblInfo.Text = "Start and endpoint info" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "usually takes" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "three lines"
Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
'
'btnZoomOut
'
Me.btnZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.btnZoomOut.Image = My.Resources.Resources.minus_white
Me.btnZoomOut.Location = New System.Drawing.Point(554, 3)
Me.btnZoomOut.Name = "btnZoomOut"
Me.btnZoomOut.Size = New System.Drawing.Size(30, 30)
Me.btnZoomOut.TabIndex = 2
Me.btnZoomOut.UseVisualStyleBackColor = True
'
'btnZoomIn
'
Me.btnZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Popup
Me.btnZoomIn.Image = My.Resources.Resources.plus_white
Me.btnZoomIn.Location = New System.Drawing.Point(590, 3)
Me.btnZoomIn.Name = "btnZoomIn"
Me.btnZoomIn.Size = New System.Drawing.Size(30, 30)
Me.btnZoomIn.TabIndex = 2
Me.btnZoomIn.UseVisualStyleBackColor = True
'
'frmGPSmap
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.ClientSize = New System.Drawing.Size(632, 464)
Me.Controls.Add(Me.btnZoomIn)
Me.Controls.Add(Me.btnZoomOut)
Me.Controls.Add(Me.WebBrowser1)
Me.Controls.Add(Me.lblInfo)
Me.Name = "frmGPSmap"
Me.Text = "GPS track"
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button

End Class
End Namespace
