''' <summary>
''' User control for changing the window for alignment for each channel
''' </summary>
''' <remarks></remarks>
Public Class ctrlSetAlignLimits

    Public Event alignLimitsChanged(ByVal lowerlimit As Single, ByVal upperlimit As Single)

    ''' <summary>
    ''' Disabled before InitializeComponent, so the designer's initial values raise no
    ''' alignLimitsChanged.
    ''' </summary>
    Public Sub New()
        'Setting the channel as disable
        Me.Enabled = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Lower and upper are sent as set, unchecked against each other.
    ''' </summary>
    Private Sub num_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numLower.ValueChanged, numUpper.ValueChanged
        If Me.Enabled Then
            'If enabled true then raise an event
            RaiseEvent alignLimitsChanged(CSng(numLower.Value), CSng(numUpper.Value))
        End If

    End Sub
End Class
