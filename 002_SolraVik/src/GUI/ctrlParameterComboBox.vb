Imports SolraVik.Data.ParticleHandling.Channel
Imports System.Drawing.Drawing2D

Namespace GUI
''' <summary>
''' Drop-down list of the measured parameters, each drawn with its icon. NewValue is raised on every
''' selection change unless DisableEvents is set.
''' </summary>
Public Class ctrlParameterComboBox
    Inherits ComboBox

    Public Event NewValue(ByRef parameter As ChannelData.ParameterSelector)

    Private _DisableEvents As Boolean
    Public Property DisableEvents() As Boolean
        Get
            Return _DisableEvents
        End Get
        Set(ByVal value As Boolean)
            _DisableEvents = value
        End Set
    End Property

#Region "Initialization"

    Public Sub New()
        Me.DrawMode = DrawMode.OwnerDrawFixed
        Me.DropDownStyle = ComboBoxStyle.DropDownList

        ' Every name added here needs a matching case in getParameterIcon, or drawing that item
        ' throws.
        For Each p As String In ChannelData.ParameterNames
            Me.Items.Add(p)
        Next p
        Me.Height = 25
        _DisableEvents = False
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()

        Dim item As ToolStripMenuItem
        ' An index of -1 means no item is being drawn, such as an empty selection box, so a
        ' "Parameters" entry with its own icon is shown instead.
        If e.Index = -1 Then
            item = New ToolStripMenuItem("Parameters")
        Else
            item = New ToolStripMenuItem(CStr(Me.Items(e.Index)))
        End If
        item.Image = getParameterIcon(item.Text)
        ' Icons are scaled to 15x15 whatever their source size, and the text starts 24 pixels in,
        ' leaving a gap after the icon.
        e.Graphics.DrawImage(item.Image, e.Bounds.Left, e.Bounds.Top, 15, 15)
        e.Graphics.DrawString(item.Text, e.Font, New SolidBrush(e.ForeColor), e.Bounds.Left + 24, e.Bounds.Top + 2)

        ' Calling the base raises DrawItem, so outside handlers still run after the default
        ' drawing.
        MyBase.OnDrawItem(e)
    End Sub

    ''' <summary>
    ''' Matching is exact and case-sensitive. An unknown name throws rather than drawing without an
    ''' icon.
    ''' </summary>
    Private Function getParameterIcon(parameterName As String) As Image
        Select Case parameterName
            Case "Parameters"
                Return My.Resources.Avg.ToBitmap
            Case "Length"
                Return My.Resources.Len1.ToBitmap
            Case "Total"
                Return My.Resources.Integral.ToBitmap
            Case "Maximum"
                Return My.Resources.Maximum.ToBitmap
            Case "Average"
                Return My.Resources.Avg.ToBitmap
            Case "Inertia"
                Return My.Resources.Inertia.ToBitmap
            Case "Center of gravity"
                Return My.Resources.CG.ToBitmap
            Case "Fill factor"
                Return My.Resources.FillF.ToBitmap
            Case "Asymmetry"
                Return My.Resources.Asym.ToBitmap
            Case "Number of cells"
                Return My.Resources.Cells.ToBitmap
            Case "Sample Length"
                Return My.Resources.SampleLength.ToBitmap
            Case "First"
                Return My.Resources.First.ToBitmap
            Case "Last"
                Return My.Resources.Last.ToBitmap
            Case "Minimum"
                Return My.Resources.Minimum.ToBitmap
            Case "SWS covariance"
                Return My.Resources.CovSWS.ToBitmap
            Case "Time of Arrival"
                Return My.Resources.k_timer_icon
            Case Else
                Throw New Exception(String.Format("Icon for parameter '{0}'not found!", parameterName))
        End Select
    End Function

#End Region

#Region "Properties"

    Public ReadOnly Property selectedParameter() As ChannelData.ParameterSelector
        Get
            ' The item text is passed through as an object, so the name lookup depends on the item
            ' still being a parameter name.
            Return ChannelData.getParameterFromName(Me.SelectedItem)
        End Get
    End Property

#End Region

#Region "Private Methods"

    Private Sub ctrlParameterComboBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedValueChanged
        ' Set DisableEvents while changing the selection from code so that listeners are not
        ' called back.
        If Not _DisableEvents Then
            RaiseEvent NewValue(ChannelData.getParameterFromName(Me.SelectedItem))
        End If
    End Sub

#End Region

End Class
End Namespace
