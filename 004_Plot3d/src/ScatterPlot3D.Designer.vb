<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScatterPlot3D
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            _renderActive.Reset()
            _renderEvent.Set()
            If _renderThread IsNot Nothing AndAlso Not _renderThread.Join(100) Then
                _renderThread.Abort()
            End If

            If (disposing AndAlso (Not (components) Is Nothing)) Then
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
        Me.GLControl1 = New OpenTK.GLControl()
        Me.SuspendLayout()
        '
        'GLControl1
        '
        Me.GLControl1.BackColor = System.Drawing.Color.Black
        Me.GLControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GLControl1.Location = New System.Drawing.Point(0, 0)
        Me.GLControl1.Name = "GLControl1"
        Me.GLControl1.Size = New System.Drawing.Size(150, 150)
        Me.GLControl1.TabIndex = 1
        Me.GLControl1.VSync = False
        '
        'ScatterPlot3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GLControl1)
        Me.Name = "ScatterPlot3D"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GLControl1 As OpenTK.GLControl
End Class
