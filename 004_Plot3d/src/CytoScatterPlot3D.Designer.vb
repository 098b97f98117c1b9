<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CytoScatterPlot3D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CytoScatterPlot3D))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ButtonChannelX = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ButtonParX = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ButtonChannelY = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ButtonParY = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ButtonChannelZ = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ButtonParZ = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonClearPlot = New System.Windows.Forms.ToolStripButton()
        Me.tsbDockUndock = New System.Windows.Forms.ToolStripButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.ScatterPlot3D1 = New Plot3d.ScatterPlot3D()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ButtonChannelX, Me.ButtonParX, Me.ToolStripSeparator1, Me.ToolStripLabel2, Me.ButtonChannelY, Me.ButtonParY, Me.ToolStripSeparator3, Me.ToolStripLabel3, Me.ButtonChannelZ, Me.ButtonParZ, Me.ToolStripSeparator2, Me.ToolStripButtonClearPlot, Me.tsbDockUndock})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(670, 20)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ButtonChannelX
        '
        Me.ButtonChannelX.Image = CType(resources.GetObject("ButtonChannelX.Image"), System.Drawing.Image)
        Me.ButtonChannelX.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonChannelX.Name = "ButtonChannelX"
        Me.ButtonChannelX.Size = New System.Drawing.Size(90, 17)
        Me.ButtonChannelX.Text = "Channel X"
        Me.ButtonChannelX.ToolTipText = "Select Channel X axis"
        '
        'ButtonParX
        '
        Me.ButtonParX.Image = CType(resources.GetObject("ButtonParX.Image"), System.Drawing.Image)
        Me.ButtonParX.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonParX.Name = "ButtonParX"
        Me.ButtonParX.Size = New System.Drawing.Size(63, 17)
        Me.ButtonParX.Text = "Par X"
        Me.ButtonParX.ToolTipText = "Select Parameter X axis"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 20)
        '
        'ButtonChannelY
        '
        Me.ButtonChannelY.Image = CType(resources.GetObject("ButtonChannelY.Image"), System.Drawing.Image)
        Me.ButtonChannelY.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonChannelY.Name = "ButtonChannelY"
        Me.ButtonChannelY.Size = New System.Drawing.Size(90, 17)
        Me.ButtonChannelY.Text = "Channel Y"
        Me.ButtonChannelY.ToolTipText = "Select Channel Y axis"
        '
        'ButtonParY
        '
        Me.ButtonParY.Image = CType(resources.GetObject("ButtonParY.Image"), System.Drawing.Image)
        Me.ButtonParY.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonParY.Name = "ButtonParY"
        Me.ButtonParY.Size = New System.Drawing.Size(63, 17)
        Me.ButtonParY.Text = "Par Y"
        Me.ButtonParY.ToolTipText = "Select Parameter Y axis"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 20)
        '
        'ButtonChannelZ
        '
        Me.ButtonChannelZ.Image = CType(resources.GetObject("ButtonChannelZ.Image"), System.Drawing.Image)
        Me.ButtonChannelZ.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonChannelZ.Name = "ButtonChannelZ"
        Me.ButtonChannelZ.Size = New System.Drawing.Size(90, 17)
        Me.ButtonChannelZ.Text = "Channel Z"
        Me.ButtonChannelZ.ToolTipText = "Select Channel Y axis"
        '
        'ButtonParZ
        '
        Me.ButtonParZ.Image = CType(resources.GetObject("ButtonParZ.Image"), System.Drawing.Image)
        Me.ButtonParZ.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ButtonParZ.Name = "ButtonParZ"
        Me.ButtonParZ.Size = New System.Drawing.Size(63, 17)
        Me.ButtonParZ.Text = "Par Z"
        Me.ButtonParZ.ToolTipText = "Select Parameter Y axis"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 20)
        '
        'ToolStripButtonClearPlot
        '
        Me.ToolStripButtonClearPlot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonClearPlot.Image = Global.Plot3d.My.Resources.Resources.DeleteHS
        Me.ToolStripButtonClearPlot.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonClearPlot.Name = "ToolStripButtonClearPlot"
        Me.ToolStripButtonClearPlot.Size = New System.Drawing.Size(23, 17)
        Me.ToolStripButtonClearPlot.Text = "Clear plot"
        '
        'tsbDockUndock
        '
        Me.tsbDockUndock.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDockUndock.Image = CType(resources.GetObject("tsbDockUndock.Image"), System.Drawing.Image)
        Me.tsbDockUndock.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDockUndock.Name = "tsbDockUndock"
        Me.tsbDockUndock.Size = New System.Drawing.Size(23, 17)
        Me.tsbDockUndock.Text = "Dock/Undock this plot"
        Me.tsbDockUndock.Visible = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.ScatterPlot3D1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ToolStrip1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(670, 406)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'ScatterPlot3D1
        '
        Me.ScatterPlot3D1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScatterPlot3D1.EnableLabels = True
        Me.ScatterPlot3D1.Location = New System.Drawing.Point(3, 23)
        Me.ScatterPlot3D1.Name = "ScatterPlot3D1"
        Me.ScatterPlot3D1.Size = New System.Drawing.Size(664, 380)
        Me.ScatterPlot3D1.TabIndex = 4
        Me.ScatterPlot3D1.xAxisLabel = "X"
        Me.ScatterPlot3D1.yAxisLabel = "Y"
        Me.ScatterPlot3D1.zAxisLabel = "Z"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(17, 17)
        Me.ToolStripLabel1.Text = "X:"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(17, 17)
        Me.ToolStripLabel2.Text = "Y:"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(17, 17)
        Me.ToolStripLabel3.Text = "Z:"
        '
        'CytoScatterPlot3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CytoScatterPlot3D"
        Me.Size = New System.Drawing.Size(670, 406)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ButtonChannelX As ToolStripDropDownButton
    Friend WithEvents ButtonParX As ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ButtonChannelY As ToolStripDropDownButton
    Friend WithEvents ButtonParY As ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ScatterPlot3D1 As ScatterPlot3D
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ButtonChannelZ As ToolStripDropDownButton
    Friend WithEvents ButtonParZ As ToolStripDropDownButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ToolStripButtonClearPlot As ToolStripButton
    Friend WithEvents tsbDockUndock As ToolStripButton
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
End Class
