Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlThumbNailPanel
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
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.thumbDrawingBoard = New SolraVik.GUI.DrawingBoard()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFileName
        '
        Me.lblFileName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileName.Location = New System.Drawing.Point(3, 128)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(121, 18)
        Me.lblFileName.TabIndex = 0
        Me.lblFileName.Text = "Label1"
        Me.lblFileName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblFileName, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.thumbDrawingBoard, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 3.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(127, 150)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'thumbDrawingBoard
        '
        Me.thumbDrawingBoard.BackColor = System.Drawing.Color.White
        Me.thumbDrawingBoard.Center = False
        Me.thumbDrawingBoard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.thumbDrawingBoard.FastDrawingMode = False
        Me.thumbDrawingBoard.ForeColor = System.Drawing.Color.Transparent
        Me.thumbDrawingBoard.Image = Nothing
        Me.thumbDrawingBoard.Location = New System.Drawing.Point(3, 3)
        Me.thumbDrawingBoard.myPointerMode = SolraVik.GUI.DrawingBoard.pointerMode.passive
        Me.thumbDrawingBoard.Name = "thumbDrawingBoard"
        Me.thumbDrawingBoard.Origin = New System.Drawing.Point(0, 0)
        Me.thumbDrawingBoard.ShowParticleWidth = False
        Me.thumbDrawingBoard.Size = New System.Drawing.Size(121, 121)
        Me.thumbDrawingBoard.TabIndex = 1
        Me.thumbDrawingBoard.ZoomFactor = 1.0R
        Me.thumbDrawingBoard.ZoomOnMouseWheel = True
        '
        'ctrlThumbNailPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.Transparent
        Me.Margin = New System.Windows.Forms.Padding(5, 8, 5, 5)
        Me.Name = "ctrlThumbNailPanel"
        Me.Size = New System.Drawing.Size(127, 150)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents thumbDrawingBoard As SolraVik.GUI.DrawingBoard
End Class
End Namespace
