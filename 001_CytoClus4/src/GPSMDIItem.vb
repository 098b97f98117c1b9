''' <summary>
''' Wraps a GPSMDI in a workspace window titled "Location" and reaches its ctrlGPS through the
''' GPSMDI for both Viewer and WinControl. All seven update hooks are empty, so selection and set
''' changes never reach this view. DeInit disposes the GPSMDI's hosting before the base item is torn
''' down.
''' </summary>
Public Class GPSMDIItem
    Inherits WorkspaceMDIItem

    Public Sub New(wf As WorkFile)
        MyBase.new(New GPSMDI(wf), wf)
    End Sub

    ''' <summary>
    ''' This function is needed to dispose the winforms control correctly.
    ''' </summary>
    Public Overrides Sub DeInit()
        ' The GPSMDI must be torn down here, while WPFControl still returns it, before the base
        ' runs.
        DirectCast(WPFControl, GPSMDI).DeInit()
        MyBase.DeInit()
    End Sub

    Protected Overrides Sub _updateParticleSelected(src As UpdateOrigin)

    End Sub

    Protected Overrides Sub _updateSetsVisibleChanged()

    End Sub

    Protected Overrides Sub _updateSetsNameChanged()

    End Sub

    Protected Overrides Sub _updateSetsIndicesChanged()

    End Sub

    Protected Overrides Sub _updateSetsColorChange()

    End Sub

    Protected Overrides Sub _updateActiveSetChanged()

    End Sub

    Protected Overrides Sub _updateAll()

    End Sub


    Public ReadOnly Property Viewer() As SolraVik.GUI.ctrlGPS
        Get
            ' WinControl is typed as UserControl, but it always returns the GPSMDI's ctrlGPS, so
            ' the conversion back to ctrlGPS holds.
            Return WinControl
        End Get
    End Property

    Protected Overrides ReadOnly Property WinControl() As Windows.Forms.UserControl
        Get
            Return DirectCast(WPFControl, GPSMDI).Viewer
        End Get
    End Property

    Public Overrides ReadOnly Property Text() As String
        Get
            Return "Location"
        End Get
    End Property

    Public Overrides ReadOnly Property IconSource() As Windows.Media.Imaging.BitmapImage
        Get
            Throw New NotImplementedException
        End Get
    End Property

    Public Overrides Sub RemoveYourself(wf As WorkFile, fromController As Boolean)
        ' The workfile does the actual removal; fromController is passed through unchanged.
        wf.RemoveMe(Me, fromController)
    End Sub

    ''' <summary>
    ''' Closing needs no handling, so the close is never cancelled here.
    ''' </summary>
    Public Overrides Sub handleClose(sender As Object, e As System.ComponentModel.CancelEventArgs)
    End Sub

    Public Overrides Sub OnSizeChanged(sender As Object, e As Windows.SizeChangedEventArgs)
    End Sub
End Class
