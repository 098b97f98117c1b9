Namespace GUI
''' <summary>
''' A tick-style toggle whose state is shown by swapping the image. Both the label and the picture
''' respond to clicks and hover.
''' </summary>
Public Class CheckButton
    Public Event CheckClicked(ByVal sender As Object, ByVal checked As Boolean)

    Private _checkstate As Boolean = False

#Region "properties"
    Public Property [Checked]() As Boolean
        Get
            Return _checkstate
        End Get
        Set(ByVal value As Boolean)
            ' Setting Checked from code only swaps the image and never raises CheckClicked.
            _checkstate = value
            If _checkstate Then
                PictureBox1.Image = My.Resources.ok_icon_contrast
            Else
                PictureBox1.Image = My.Resources.Actions_dialog_ok_icon
            End If
        End Set
    End Property

    Public Property TextLabel() As String
        Get
            Return Label2.Text
        End Get
        Set(ByVal value As String)
            Label2.Text = value
        End Set
    End Property
#End Region

#Region "events"
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Label2.Click, PictureBox1.Click
        ' The state is flipped before the event is raised, so handlers receive the new value.
        Checked = Not _checkstate
        RaiseEvent CheckClicked(Me, [Checked])
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Label2.MouseEnter, PictureBox1.MouseEnter
        ' Alpha 200 of 255 gives a partly transparent hover highlight.
        Me.PictureBox1.BackColor = Color.FromArgb(200, 255, 255, 100)
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Label2.MouseLeave, PictureBox1.MouseLeave
        Me.PictureBox1.BackColor = Color.Transparent
    End Sub
#End Region

End Class
End Namespace
