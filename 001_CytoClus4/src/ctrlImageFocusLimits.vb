' Keeps two numeric inputs as a focus range whose lower value stays strictly below the upper one,
' and reports each change through ImageFocusLimitsChanged while the control is enabled. The
' constructor disables the control, so no events are raised until a caller enables it.
Option Strict Off
Public Class ctrlImageFocusLimits

    Public Event ImageFocusLimitsChanged(ByVal lowerlimit As Single, ByVal upperlimit As Single)

    Public Sub New()
        'Setting the channel as disable
        Me.Enabled = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub nudFocusRangeMin_ValueChanged(sender As Object, e As EventArgs) Handles nudFocusRangeMin.ValueChanged
        If nudFocusRangeMin.Value >= nudFocusRangeMax.Value Then
            ' Pushes the maximum 0.1 above the minimum, capped at its Maximum; for example min 5.0
            ' and max 5.0 gives max 5.1. This raises the other handler's ValueChanged, so one edit
            ' can report the range twice.
            nudFocusRangeMax.Value = Math.Min(CDbl(nudFocusRangeMin.Value) + 0.1, CDbl(nudFocusRangeMax.Maximum))
            ' When the maximum is already at its cap, the minimum is pulled 0.1 below it instead.
            If nudFocusRangeMin.Value >= nudFocusRangeMax.Value Then
                nudFocusRangeMin.Value = Math.Max(CDbl(nudFocusRangeMax.Value) - 0.1, CDbl(nudFocusRangeMin.Minimum))
            End If
        End If
        If Me.Enabled Then
            'If enabled true then raise an event
            RaiseEvent ImageFocusLimitsChanged(CSng(nudFocusRangeMin.Value), CSng(nudFocusRangeMax.Value))
        End If
    End Sub

    Private Sub nudFocusRangeMax_ValueChanged(sender As Object, e As EventArgs) Handles nudFocusRangeMax.ValueChanged
        If nudFocusRangeMax.Value <= nudFocusRangeMin.Value Then
            ' Mirrors the minimum handler, moving the minimum down first and the maximum up only
            ' when the minimum is at its floor.
            nudFocusRangeMin.Value = Math.Max(CDbl(nudFocusRangeMax.Value) - 0.1, CDbl(nudFocusRangeMin.Minimum))
            If nudFocusRangeMax.Value <= nudFocusRangeMin.Value Then
                nudFocusRangeMax.Value = Math.Min(CDbl(nudFocusRangeMin.Value) + 0.1, CDbl(nudFocusRangeMax.Maximum))
            End If
        End If
        If Me.Enabled Then
            'If enabled true then raise an event
            RaiseEvent ImageFocusLimitsChanged(CSng(nudFocusRangeMin.Value), CSng(nudFocusRangeMax.Value))
        End If
    End Sub
End Class
