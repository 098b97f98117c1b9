' Wraps a 3D scatter plot as a workspace MDI item. After the constructor, one of the two init
' overloads must configure the viewer. The definition form binds the viewer to the workspace's
' data file, sets and axes, while the data-file form only plots that file's particles. Axis
' changes flow both ways: the viewer's updateDefinition event sends a fresh Definition to the
' workspace controller, and update3DDefinitions applies axes pushed back to this item. Set-related
' notifications recalculate the whole plot from the data file's split particles.
Imports SolraVik.PlotSettings
Imports Plot3d
Imports log4net
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls

Public Class Plot3DMDIItem
    Inherits WorkspaceMDIItem

    ''' <summary>
    ''' One logger for the class, named after its declaring type.
    ''' </summary>
    Private Shared _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New(wf As WorkFile)
        MyBase.new(New Plot3DMDI(), wf)
        ID = -1
        AddHandler Viewer.updateDefinition, AddressOf updateDef_handle
    End Sub

    Public Overrides Sub DeInit()
        CType(WPFControl, Plot3DMDI).DeInit()
        MyBase.DeInit()
    End Sub


    ''' <summary>
    ''' Identifier of the definition this window shows. Only init(def) sets it, so it stays 0 after
    ''' the data-file overload.
    ''' </summary>
    Private _GUID As Integer

    Public ReadOnly Property Viewer As CytoScatterPlot3D
        Get
            Return CType(WinControl, CytoScatterPlot3D)
        End Get
    End Property

    Public ReadOnly Property Definition() As DotPlot3DDefinition
        Get
            ' Built anew on each read from the viewer's current axes and the stored _GUID, so it
            ' reflects axis changes made in the viewer.
            Return New DotPlot3DDefinition(Viewer.XAxis, Viewer.YAxis, Viewer.ZAxis, _GUID)
        End Get
    End Property

    Public Sub init(def As DotPlot3DDefinition)
        _log.DebugFormat("init()")

        If _workspaceFile.Datafile Is Nothing OrElse _workspaceFile Is Nothing Then
            Throw New ArgumentException("You need to setup the datafile and workspace in the ctor before calling this function!!!")
        End If

        Me._GUID = def.GUID

        Viewer.ShowClearButton = False
        Viewer.Init(_workspaceFile.Datafile.CytoSettings, False)
        Viewer.Sets = _workspaceFile.Sets
        Viewer.SetAxis(def.xaxis, def.yaxis, def.zaxis)
    End Sub

    'Alternative version for top menu, "3D plot"
    Public Sub init(df As SolraVik.Data.DataFileWrapper)
        _log.DebugFormat("init(df)")

        Viewer.ShowClearButton = False
        Viewer.Init(df.CytoSettings, False)

        ' No Sets or axes are assigned on this path, and the plot is calculated directly from the
        ' file's split particles.
        Viewer.Calculate(df.splittedParticles)
    End Sub

#Region "Update functions"

    Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)
        Viewer.SelectParticle(Me._workspaceFile.selectedParticle)
        Viewer.PlotMarker()
    End Sub

    Protected Overrides Sub _updateSetsVisibleChanged()
        Viewer.Calculate(Me._workspaceFile.Datafile.splittedParticles)
    End Sub

    Protected Overrides Sub _updateSetsNameChanged()
    End Sub

    Protected Overrides Sub _updateSetsIndicesChanged()
        Viewer.Calculate(Me._workspaceFile.Datafile.splittedParticles)
    End Sub

    Protected Overrides Sub _updateSetsColorChange()
        Viewer.Calculate(Me._workspaceFile.Datafile.splittedParticles)
    End Sub

    Protected Overrides Sub _updateActiveSetChanged()
        Viewer.Calculate(Me._workspaceFile.Datafile.splittedParticles)
    End Sub

    Public Sub update3DDefinitions(def As DotPlot3DDefinition)
        ' IsNot compares references, so an axis object equal in content but a different instance
        ' still counts as a change. When all three are the same objects, SetAxis is not called.
        If (def.xaxis IsNot Viewer.XAxis) Or (def.yaxis IsNot Viewer.YAxis) Or (def.zaxis IsNot Viewer.ZAxis) Then
            Viewer.SetAxis(def.xaxis, def.yaxis, def.zaxis)
        End If
    End Sub

    Private Sub updateDef_handle()
        Me._workspaceFile.WorkspaceController.update3DDefinitions(Definition)
    End Sub

    Protected Overrides Sub _updateAll()
        ' Marker first, then a full recalculation through the visible-sets path.
        Me.updateParticleSelected(UpdateOrigin.Unknown)
        Me.updateSetsVisibleChanged()
    End Sub
#End Region

    Protected Overrides ReadOnly Property WinControl() As System.Windows.Forms.UserControl
        Get
            Return CType(WPFControl, Plot3DMDI).Viewer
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
            ' ID 4 gives "3D-Cytogram 4", and -1 gives "3D-Cytogram".
            If Me.ID >= 0 Then
                s = "3D-Cytogram " & Me.ID
            Else
                s = "3D-Cytogram"
            End If
            Return s
        End Get
    End Property

    Public Overrides ReadOnly Property IconSource As System.Windows.Media.Imaging.BitmapImage
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Sub RemoveYourself(wf As WorkFile, fromController As Boolean)
        wf.RemoveMe(Me, fromController)
    End Sub


    Public Overrides Sub handleClose(sender As Object, e As CancelEventArgs)
    End Sub

    Public Overrides Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
    End Sub
End Class
