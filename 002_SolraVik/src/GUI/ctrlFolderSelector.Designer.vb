Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctrlFolderSelector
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctrlFolderSelector))
        Me.TreeViewFolderBrowser1 = New Raccoom.Windows.Forms.TreeViewFolderBrowser()
        Me.ToolStrip1 = New SolraVik.GUI.ToolStripEx()
        Me.tsbClearAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeViewFolderBrowser1
        '
        Me.TreeViewFolderBrowser1.DataSource = Nothing
        Me.TreeViewFolderBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewFolderBrowser1.HideSelection = False
        Me.TreeViewFolderBrowser1.Location = New System.Drawing.Point(0, 25)
        Me.TreeViewFolderBrowser1.Name = "TreeViewFolderBrowser1"
        Me.TreeViewFolderBrowser1.SelectedDirectories = CType(resources.GetObject("TreeViewFolderBrowser1.SelectedDirectories"), System.Collections.Specialized.StringCollection)
        Me.TreeViewFolderBrowser1.Size = New System.Drawing.Size(329, 315)
        Me.TreeViewFolderBrowser1.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbClearAll})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(329, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbClearAll
        '
        Me.tsbClearAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbClearAll.Image = CType(resources.GetObject("tsbClearAll.Image"), System.Drawing.Image)
        Me.tsbClearAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClearAll.Name = "tsbClearAll"
        Me.tsbClearAll.Size = New System.Drawing.Size(72, 22)
        Me.tsbClearAll.Text = "Select none"
        '
        'ctrlFolderSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeViewFolderBrowser1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ctrlFolderSelector"
        Me.Size = New System.Drawing.Size(329, 340)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TreeViewFolderBrowser1 As Raccoom.Windows.Forms.TreeViewFolderBrowser
    Friend WithEvents ToolStrip1 As SolraVik.GUI.ToolStripEx
    Friend WithEvents tsbClearAll As System.Windows.Forms.ToolStripButton
End Class
End Namespace
