Namespace GUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBFolderListUserControl
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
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

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanelList = New System.Windows.Forms.TableLayoutPanel()
        Me.SuspendLayout()
        '
        'TableLayoutPanelList
        '
        Me.TableLayoutPanelList.AutoScroll = True
        Me.TableLayoutPanelList.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanelList.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanelList.ColumnCount = 1
        Me.TableLayoutPanelList.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanelList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelList.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanelList.Name = "TableLayoutPanelList"
        Me.TableLayoutPanelList.Padding = New System.Windows.Forms.Padding(3, 0, 2, 0)
        Me.TableLayoutPanelList.RowCount = 1
        Me.TableLayoutPanelList.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 150.0!))
        Me.TableLayoutPanelList.Size = New System.Drawing.Size(410, 150)
        Me.TableLayoutPanelList.TabIndex = 1
        '
        'DBFolderListUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanelList)
        Me.Name = "DBFolderListUserControl"
        Me.Size = New System.Drawing.Size(410, 150)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanelList As System.Windows.Forms.TableLayoutPanel

End Class
End Namespace
