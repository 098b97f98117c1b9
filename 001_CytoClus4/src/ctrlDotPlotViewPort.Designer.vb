<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlDotPlotViewPort
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            RemoveHandler LayoutSettingsChanged, AddressOf ctrlDotPlotViewPort_LayoutSettingsChanged
            If disposing AndAlso _gateBuilder IsNot Nothing Then
                _gateBuilder.Dispose()
                _gateBuilder = Nothing
            End If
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlDotPlotViewPort))
        Me.dotPlotPane = New ZedGraphControlEx()
        Me.ToolStrip1 = New SolraVik.GUI.ToolStripEx()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButtonNormalMouseMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButtonRectangleMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFreeFormMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPolygonMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRangeXMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRangeYMode = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbAxisScale = New System.Windows.Forms.ToolStripButton()
        Me.tsbMoveGate = New System.Windows.Forms.ToolStripButton()
        Me.tsbClearGate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSaveImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomToFit = New System.Windows.Forms.ToolStripButton()
        Me.AxisRangePane = New CytoClus4.AxisRangePane()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dotPlotPane
        '
        Me.dotPlotPane.CustomCursor = System.Windows.Forms.Cursors.Default
        Me.dotPlotPane.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dotPlotPane.Location = New System.Drawing.Point(0, 25)
        Me.dotPlotPane.MinimumSize = New System.Drawing.Size(20, 20)
        Me.dotPlotPane.Name = "dotPlotPane"
        Me.dotPlotPane.PanButtons2 = System.Windows.Forms.MouseButtons.Left
        Me.dotPlotPane.PanModifierKeys = System.Windows.Forms.Keys.None
        Me.dotPlotPane.ScrollGrace = 0R
        Me.dotPlotPane.ScrollMaxX = 0R
        Me.dotPlotPane.ScrollMaxY = 0R
        Me.dotPlotPane.ScrollMaxY2 = 0R
        Me.dotPlotPane.ScrollMinX = 0R
        Me.dotPlotPane.ScrollMinY = 0R
        Me.dotPlotPane.ScrollMinY2 = 0R
        Me.dotPlotPane.SelectModifierKeys = System.Windows.Forms.Keys.None
        Me.dotPlotPane.Size = New System.Drawing.Size(557, 581)
        Me.dotPlotPane.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel2, Me.ToolStripButtonNormalMouseMode, Me.ToolStripButtonZoomMode, Me.ToolStripSeparator3, Me.ToolStripLabel1, Me.ToolStripButtonRectangleMode, Me.ToolStripButtonFreeFormMode, Me.ToolStripButtonPolygonMode, Me.ToolStripButtonRangeXMode, Me.ToolStripButtonRangeYMode, Me.ToolStripSeparator2, Me.tsbAxisScale, Me.tsbMoveGate, Me.tsbClearGate, Me.ToolStripSeparator1, Me.tsbSaveImage, Me.ToolStripButtonZoomToFit})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(557, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(46, 22)
        Me.ToolStripLabel2.Text = "Mouse:"
        '
        'ToolStripButtonNormalMouseMode
        '
        Me.ToolStripButtonNormalMouseMode.Checked = True
        Me.ToolStripButtonNormalMouseMode.CheckOnClick = True
        Me.ToolStripButtonNormalMouseMode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonNormalMouseMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNormalMouseMode.Image = My.Resources.Resources.hand
        Me.ToolStripButtonNormalMouseMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNormalMouseMode.Name = "ToolStripButtonNormalMouseMode"
        Me.ToolStripButtonNormalMouseMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonNormalMouseMode.Text = "Pan mode. Left mouse drag: pan. Middle mouse drag: zoom select. Mouse scroll: zoo" &
    "m. "
        '
        'ToolStripButtonZoomMode
        '
        Me.ToolStripButtonZoomMode.CheckOnClick = True
        Me.ToolStripButtonZoomMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomMode.Image = My.Resources.Resources.zoom
        Me.ToolStripButtonZoomMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomMode.Name = "ToolStripButtonZoomMode"
        Me.ToolStripButtonZoomMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomMode.Text = "Zoom mode. Left mouse drag: zoom select. Middle mouse drag: pan. Mouse scroll: zo" &
    "om"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(39, 22)
        Me.ToolStripLabel1.Text = "Gates:"
        '
        'ToolStripButtonRectangleMode
        '
        Me.ToolStripButtonRectangleMode.CheckOnClick = True
        Me.ToolStripButtonRectangleMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRectangleMode.Image = My.Resources.Resources.rectangle
        Me.ToolStripButtonRectangleMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRectangleMode.Name = "ToolStripButtonRectangleMode"
        Me.ToolStripButtonRectangleMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRectangleMode.Text = "Draw a rectangle selection set"
        '
        'ToolStripButtonFreeFormMode
        '
        Me.ToolStripButtonFreeFormMode.CheckOnClick = True
        Me.ToolStripButtonFreeFormMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFreeFormMode.Image = My.Resources.Resources.Freeformpencil
        Me.ToolStripButtonFreeFormMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFreeFormMode.Name = "ToolStripButtonFreeFormMode"
        Me.ToolStripButtonFreeFormMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFreeFormMode.Text = "Draw a freeform selection set"
        '
        'ToolStripButtonPolygonMode
        '
        Me.ToolStripButtonPolygonMode.CheckOnClick = True
        Me.ToolStripButtonPolygonMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPolygonMode.Image = My.Resources.Resources.polygon
        Me.ToolStripButtonPolygonMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPolygonMode.Name = "ToolStripButtonPolygonMode"
        Me.ToolStripButtonPolygonMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonPolygonMode.Text = "Draw a polygon selection set"
        '
        'ToolStripButtonRangeXMode
        '
        Me.ToolStripButtonRangeXMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRangeXMode.Image = My.Resources.Resources.rangeHorizontal
        Me.ToolStripButtonRangeXMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRangeXMode.Name = "ToolStripButtonRangeXMode"
        Me.ToolStripButtonRangeXMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRangeXMode.Text = "Draw a horizontal range selection set"
        '
        'ToolStripButtonRangeYMode
        '
        Me.ToolStripButtonRangeYMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRangeYMode.Image = My.Resources.Resources.rangeVertical
        Me.ToolStripButtonRangeYMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRangeYMode.Name = "ToolStripButtonRangeYMode"
        Me.ToolStripButtonRangeYMode.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRangeYMode.Text = "Draw a vertical range selection set"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbAxisScale
        '
        Me.tsbAxisScale.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbAxisScale.CheckOnClick = True
        Me.tsbAxisScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAxisScale.Image = CType(resources.GetObject("tsbAxisScale.Image"), System.Drawing.Image)
        Me.tsbAxisScale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAxisScale.Name = "tsbAxisScale"
        Me.tsbAxisScale.Size = New System.Drawing.Size(23, 22)
        Me.tsbAxisScale.Text = "Set axis ranges"
        '
        'tsbMoveGate
        '
        Me.tsbMoveGate.CheckOnClick = True
        Me.tsbMoveGate.Image = CType(resources.GetObject("tsbMoveGate.Image"), System.Drawing.Image)
        Me.tsbMoveGate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveGate.Name = "tsbMoveGate"
        Me.tsbMoveGate.Size = New System.Drawing.Size(57, 22)
        Me.tsbMoveGate.Text = "Move"
        Me.tsbMoveGate.ToolTipText = "Move existing gates around"
        '
        'tsbClearGate
        '
        Me.tsbClearGate.Enabled = False
        Me.tsbClearGate.Image = My.Resources.Resources.cross_small
        Me.tsbClearGate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClearGate.Name = "tsbClearGate"
        Me.tsbClearGate.Size = New System.Drawing.Size(54, 22)
        Me.tsbClearGate.Text = "Clear"
        Me.tsbClearGate.ToolTipText = "Clear the selections for the selected set."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSaveImage
        '
        Me.tsbSaveImage.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveImage.Image = My.Resources.Resources.image_export
        Me.tsbSaveImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveImage.Name = "tsbSaveImage"
        Me.tsbSaveImage.Size = New System.Drawing.Size(23, 22)
        Me.tsbSaveImage.Text = "Save current plot as image"
        '
        'ToolStripButtonZoomToFit
        '
        Me.ToolStripButtonZoomToFit.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButtonZoomToFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomToFit.Image = My.Resources.Resources.magnifier_zoom_fit
        Me.ToolStripButtonZoomToFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomToFit.Name = "ToolStripButtonZoomToFit"
        Me.ToolStripButtonZoomToFit.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomToFit.Text = "Zoom to fit"
        '
        'AxisRangePane
        '
        Me.AxisRangePane.Location = New System.Drawing.Point(373, 28)
        Me.AxisRangePane.Name = "AxisRangePane"
        Me.AxisRangePane.Size = New System.Drawing.Size(181, 58)
        Me.AxisRangePane.TabIndex = 2
        Me.AxisRangePane.Visible = False
        '
        'ctrlDotPlotViewPort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AxisRangePane)
        Me.Controls.Add(Me.dotPlotPane)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ctrlDotPlotViewPort"
        Me.Size = New System.Drawing.Size(557, 606)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dotPlotPane As ZedGraphControlEx
    Friend WithEvents ToolStrip1 As SolraVik.GUI.ToolStripEx
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripButtonNormalMouseMode As ToolStripButton
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents tsbAxisScale As ToolStripButton
    Friend WithEvents AxisRangePane As CytoClus4.AxisRangePane
    Friend WithEvents tsbClearGate As ToolStripButton
    Friend WithEvents tsbSaveImage As ToolStripButton
    Friend WithEvents ToolStripButtonZoomMode As ToolStripButton
    Friend WithEvents ToolStripButtonRectangleMode As ToolStripButton
    Friend WithEvents ToolStripButtonFreeFormMode As ToolStripButton
    Friend WithEvents ToolStripButtonPolygonMode As ToolStripButton
    Friend WithEvents ToolStripLabel2 As ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripButtonRangeXMode As ToolStripButton
    Friend WithEvents ToolStripButtonRangeYMode As ToolStripButton
    Friend WithEvents ToolStripButtonZoomToFit As ToolStripButton
    Friend WithEvents tsbMoveGate As ToolStripButton
End Class
