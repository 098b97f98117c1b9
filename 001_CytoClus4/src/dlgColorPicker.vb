''' <summary>
''' Picks a colour for a set: one of the swatches, or any colour through "Other colour...".
''' </summary>
Public Class dlgColorPicker

    Private Shared ReadOnly _swatches As Color() = {Color.Red, Color.Blue, Color.Green, Color.Orange, Color.Purple, Color.Brown,
                                                    Color.Magenta, Color.Teal, Color.Olive, Color.Navy, Color.Gold, Color.DeepSkyBlue,
                                                    Color.LimeGreen, Color.Crimson, Color.DarkOrange, Color.SlateGray, Color.Black, Color.Gray}
    Private _color As Color = Color.Empty

    Public Sub New()
        InitializeComponent()
        For Each c In _swatches
            Dim swatch As New Button()
            swatch.BackColor = c
            swatch.FlatStyle = FlatStyle.Flat
            swatch.Size = New Size(28, 28)
            swatch.Margin = New Padding(2)
            swatch.Name = "swatch" & c.Name
            AddHandler swatch.Click, AddressOf swatch_Click
            flpSwatches.Controls.Add(swatch)
        Next
    End Sub

    ''' <summary>
    ''' The chosen colour; Color.Empty until one is chosen.
    ''' </summary>
    Public ReadOnly Property Color As Color
        Get
            Return _color
        End Get
    End Property

    Private Sub swatch_Click(sender As Object, e As EventArgs)
        choose(CType(sender, Button).BackColor)
    End Sub

    Private Sub btnOther_Click(sender As Object, e As EventArgs) Handles btnOther.Click
        Using dlg As New ColorDialog()
            dlg.FullOpen = True
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                choose(dlg.Color)
            End If
        End Using
    End Sub

    Private Sub choose(c As Color)
        _color = c
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
