' Wraps a dot-plot viewport in a workspace MDI window and keeps it in step with the workspace.
' Both constructors build a DotMDI host, from a plot definition or from an existing viewport, and
' the WinForms viewport is reached back through WinControl and Viewer. Workspace notifications
' arrive through the _update overrides, and most of them end in rePlot, which draws only once the
' WPF host is loaded.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls
Imports SolraVik.PlotSettings

Public Class DotMDIItem
    Inherits WorkspaceMDIItem

    Public Sub New(wf As WorkFile, def As DotPlotDefinition)
        MyBase.new(New DotMDI(def, wf), wf)
        ' -1 marks an unnumbered window, and Text then shows no number.
        Me.ID = -1
    End Sub

    Public Sub New(DotplotViewport As ctrlDotPlotViewPort, workspace As WorkFile)
        MyBase.new(New DotMDI(DotplotViewport), workspace)
        Me.ID = -1
    End Sub

    Public ReadOnly Property Viewer As ctrlDotPlotViewPort
        Get
            Return CType(Me.WinControl, ctrlDotPlotViewPort)
        End Get
    End Property

    Public Overrides Sub DeInit()
        ' Tears down the DotMDI host first, then lets the base class finish its own cleanup.
        CType(WPFControl, DotMDI).DeInit()
        MyBase.DeInit()
    End Sub
    Public Overridable Sub rePlot()
        ' An update that arrives before the window is loaded draws nothing. plot draws the data,
        ' plotMarker draws the selected-particle marker, and Invalidate forces a repaint.
        If (Me.WPFControl.IsLoaded) Then
            Viewer.plot()
            Viewer.plotMarker()
            Viewer.Invalidate()
        End If
    End Sub

#Region "Update functions"
    Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)
        ' Only the marker depends on the selected particle, so the full plot is not redrawn.
        Viewer.plotMarker()
    End Sub

    Protected Overrides Sub _updateSetsVisibleChanged()
        Me.rePlot()
    End Sub

    Protected Overrides Sub _updateSetsIndicesChanged()
        Me.rePlot()
    End Sub

    Protected Overrides Sub _updateSetsColorChange()
        Me.rePlot()
    End Sub

    Protected Overrides Sub _updateActiveSetChanged()
        ' The viewport hears of the new active set before the redraw, and only when loaded; rePlot
        ' still checks loading on its own.
        If (Me.WPFControl.IsLoaded) Then
            Me.Viewer.ActiveSetChanged()
        End If
        Me.rePlot()
    End Sub

    Protected Overrides Sub _updateSetsNameChanged()
        Me.Viewer.updateSetNames()
    End Sub

    Protected Overrides Sub _updateAll()
        ' Goes through the base class's public update methods rather than the protected overrides,
        ' in the order marker, set names, full plot.
        Me.updateParticleSelected(UpdateOrigin.Unknown)
        Me.updateSetsNameChanged()
        Me.rePlot()
    End Sub
#End Region

    Protected Overrides ReadOnly Property WinControl() As System.Windows.Forms.UserControl
        Get
            Return CType(Me.WPFControl(), DotMDI).Viewer
        End Get
    End Property

    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            Me._ID = value
        End Set
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            Dim s As String
            ' ID 3 gives "Cytogram 3", and the constructors' -1 gives plain "Cytogram".
            If Me.ID >= 0 Then
                s = "Cytogram " & Me.ID
            Else
                s = "Cytogram"
            End If
            Return s
        End Get
    End Property

    Public Shared ReadOnly Property layoutSettings As DotPlotProps
        Get
            ' Shared, so every dot-plot window reads the same settings held on
            ' ctrlDotPlotViewPort.
            Return ctrlDotPlotViewPort.LayoutSettings
        End Get
    End Property


    Public Overrides ReadOnly Property IconSource As BitmapImage
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Sub RemoveYourself(wf As WorkFile, fromController As Boolean)
        wf.RemoveMe(Me, fromController)
    End Sub

    Public Overrides Sub handleClose(sender As Object, e As CancelEventArgs)
        ' Asks only when the plot holds gates and the data file is not being closed, so during a
        ' data-file close the window shuts without a prompt. Cancel sets e.Cancel, which keeps the
        ' window open.
        If (Me.Viewer.hasGates() And Not Me._workspaceFile.DatafileCloseActive) Then
            If System.Windows.MessageBox.Show("This plot contains gates. These will be removed when the plot is closed. Are you sure?", "Confirmation", MessageBoxButton.OKCancel, MessageBoxImage.Question) = MessageBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub

    Public Overrides Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
        If (Me.WPFControl.IsLoaded) Then
            ' Calls the viewport's own rePlot, not this class's rePlot.
            Me.Viewer.rePlot()
        End If
    End Sub

End Class
