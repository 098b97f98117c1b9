' Shows one imaged particle in a workspace window and records which particle that is in
' ParticleID. The particle can be swapped explicitly with SetNewParticle or by a workspace
' selection change, and both paths update the ImageMDI first and ParticleID second. The window has
' no WinForms control, so WinControl returns Nothing and Viewer casts the WPF control directly.
' Set-related notifications do nothing.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports System.Windows.Controls
Imports SolraVik.Data.ParticleHandling

Public Class ImageMDIItem
    Inherits WorkspaceMDIItem

	Public Sub New(wf As WorkFile, particle As ImagedParticle)
		MyBase.New(New ImageMDI(wf, particle), wf)
		Me.ID = -1
		' ParticleID starts as the ID of the particle the window was opened with.
		Me.ParticleID = particle.ID
	End Sub

	Public Sub SetNewParticle(p As ImagedParticle)
		CType(Me.WPFControl, ImageMDI).SetNewParticle(p)
		ParticleID = p.ID
	End Sub

	Public Overrides ReadOnly Property IconSource As BitmapImage
		Get
			Return Nothing
		End Get
	End Property

	Public ReadOnly Property Viewer As ImageMDI
		Get
			' Read from the WPF control itself, since WinControl is Nothing for this window.
			Return CType(Me._WPFControl, ImageMDI)
		End Get
	End Property

    Private _ID As Integer
    Public Property ID() As Integer
        Get
            Return Me._ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            Dim s As String
            ' ID 1 gives "Image viewer 1", and the constructor's -1 gives "Image viewer".
            If Me.ID >= 0 Then
                s = "Image viewer " & Me.ID
            Else
                s = "Image viewer"
            End If
            Return s
        End Get
    End Property

	Public Property ParticleID As Integer

    Protected Overrides ReadOnly Property WinControl() As System.Windows.Forms.UserControl
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Sub handleClose(sender As System.Object, e As System.ComponentModel.CancelEventArgs)

    End Sub


    Public Overrides Sub OnSizeChanged(sender As Object, e As System.Windows.SizeChangedEventArgs)

    End Sub

    Public Overrides Sub RemoveYourself(wf As WorkFile, fromController As Boolean)
        wf.RemoveMe(Me, fromController)
    End Sub


#Region "Update functions"
	Protected Overrides Sub _updateActiveSetChanged()
		'NA
	End Sub

	Protected Overrides Sub _updateAll()
		'NA
	End Sub

	Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)
		' Reads the workspace's current selection rather than a value passed in, and src is not
		' used.
		Dim p = Me._workspaceFile.selectedParticle
		' Only a particle with an image, and only the viewer that IsLastImageViewer picks, follows
		' the selection. Other image viewers keep their particle. AndAlso stops before the cast
		' when there is no image.
		If p.hasImage AndAlso Me._workspaceFile.IsLastImageViewer(Me) Then
			CType(Me.WPFControl, ImageMDI).SetNewParticle(CType(p, ImagedParticle))
			ParticleID = p.ID
		End If
	End Sub

	Protected Overrides Sub _updateSetsColorChange()
		'NA
	End Sub

	Protected Overrides Sub _updateSetsIndicesChanged()
		'NA
	End Sub

	Protected Overrides Sub _updateSetsNameChanged()
		'NA
	End Sub

	Protected Overrides Sub _updateSetsVisibleChanged()
		'NA
	End Sub
#End Region

End Class
