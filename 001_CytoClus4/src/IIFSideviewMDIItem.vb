' Wraps an IIFSideView WPF control as a workspace window titled "Images" and turns workspace
' notifications into viewer calls. Changes to the active set, to set colour, to set visibility,
' and full updates each trigger a complete Viewer.update. Selecting a particle is passed on only
' when that particle has an image. Changes to set indices and names are ignored, as are closing,
' resizing and removal.
Imports System.ComponentModel
Imports System.Windows

Public Class IIFSideViewMDIItem
    Inherits WorkspaceMDIItem


    Public Sub New(wf As WorkFile)
        MyBase.New(New IIFSideView(wf), wf)
    End Sub

    Public Overrides Sub DeInit()
        DirectCast(WPFControl, IIFSideView).DeInit()
        MyBase.DeInit()
    End Sub

    Public Overrides ReadOnly Property Text As String
        Get
            Return "Images"
        End Get
    End Property

    Public Overrides ReadOnly Property IconSource As System.Windows.Media.Imaging.BitmapImage
        Get
            Return New System.Windows.Media.Imaging.BitmapImage(New Uri("icons/Photos-icon_16x16.png", UriKind.Relative))
        End Get
    End Property

    Public ReadOnly Property Viewer As IIFSideView
        Get
            ' Returns the IIFSideView that the constructor handed to the base class.
            Return _WPFControl
        End Get
    End Property

    Protected Overrides ReadOnly Property WinControl() As System.Windows.Forms.UserControl
        Get
            ' There is no WinForms control, because the view is pure WPF.
            Return Nothing
        End Get
    End Property

    Public Overrides Sub handleClose(sender As Object, e As CancelEventArgs)
    End Sub

    Public Overrides Sub OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
    End Sub

    Public Overrides Sub RemoveYourself(wf As WorkFile, fromController As Boolean)
    End Sub

    Protected Overrides Sub _updateActiveSetChanged()
        Viewer.update()
    End Sub

    Protected Overrides Sub _updateAll()
        Viewer.update()
    End Sub

    Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)
        ' Selections that come from the side viewer itself are not sent back to it, and particles
        ' without an image are skipped.
        If _workspaceFile.selectedParticle.hasImage AndAlso src <> UpdateOrigin.IifSideViewer Then
            Viewer.UpdateParticleSelected(_workspaceFile.selectedParticle.ID, src)
        End If
    End Sub

    Public Sub InvalidateAllImages()
        Viewer.InvalidateAllImages()
    End Sub

    Protected Overrides Sub _updateSetsColorChange()
        Viewer.update()
    End Sub

    Protected Overrides Sub _updateSetsIndicesChanged()
    End Sub

    Protected Overrides Sub _updateSetsNameChanged()
        'nop
    End Sub

    Protected Overrides Sub _updateSetsVisibleChanged()
        Viewer.update()
    End Sub

End Class
