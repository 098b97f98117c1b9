' Wraps a particle viewer as a workspace MDI item that follows the workspace's selected set and
' selected particle. Changes to the set's indices or to the active set reload the viewer's
' particle range from the selected set's particle IDs, and a selection change moves the viewer to
' the selected particle. Visibility, name and color changes of sets are ignored.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls
Imports System.Windows.Forms.Integration
Imports SolraVik
Imports SolraVik.PlotSettings

Public Class PulseMDIItem
    Inherits WorkspaceMDIItem

    Public Sub New(wf As WorkFile)
        ' No ID is kept for this window, so its title is always "Particle viewer".
        MyBase.New(New PulseMDI(wf), wf)
    End Sub

    Public Overrides Sub DeInit()
        CType(WPFControl, PulseMDI).DeInit()
        MyBase.DeInit()
    End Sub

    Public ReadOnly Property Viewer As ctrlPartViewPort
        Get
            Return CType(Me.WinControl, ctrlPartViewPort)
        End Get
    End Property

    'Called when a new particle range has been selected
    Public Sub changeParticleRange()
        ' Takes the particle IDs of the workspace's currently selected set.
        Viewer.changeParticleRange(Me._workspaceFile.SelectedSet.ParticleIDs)
    End Sub

#Region "Update functions"
    Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)
        Me.Viewer.changeParticle(Me._workspaceFile.selectedParticle, ChangeEvents.Suppress)
    End Sub

    Protected Overrides Sub _updateSetsVisibleChanged()

    End Sub

    Protected Overrides Sub _updateSetsNameChanged()

    End Sub

    Protected Overrides Sub _updateSetsIndicesChanged()
        changeParticleRange()
    End Sub

    Protected Overrides Sub _updateSetsColorChange()
    End Sub

    Protected Overrides Sub _updateActiveSetChanged()
        changeParticleRange()
    End Sub

    Protected Overrides Sub _updateAll()
        ' The range is loaded before the particle is selected, so the selection is applied to the
        ' new set's particles.
        Me.updateActiveSetChanged()
        Me.updateParticleSelected(UpdateOrigin.Unknown)
    End Sub
#End Region

    Protected Overrides ReadOnly Property WinControl() As System.Windows.Forms.UserControl
        Get
            Return CType(Me.WPFControl(), PulseMDI).Viewer
        End Get
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            Return "Particle viewer"
        End Get
    End Property

    Public Shared ReadOnly Property layoutSettings As PulseGraphProps
        Get
            ' Shared settings of ctrlPartViewPort, the same for every particle viewer window.
            Return ctrlPartViewPort.mySettings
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

    End Sub


    Public Overrides Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)

    End Sub
End Class
