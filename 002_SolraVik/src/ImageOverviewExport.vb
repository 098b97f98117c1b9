Public Class ImageOverviewExport

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#Region "   Private vars"
#End Region

#Region "   Events"

    Private Sub chkTargetWidth_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTargetWidth.CheckedChanged
        ' Width entry follows the checkbox; the designer limits it to 100–100000.
        nupTargetWidth.Enabled = chkTargetWidth.Checked
    End Sub

#End Region

End Class
