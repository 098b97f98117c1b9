Imports SolraVik.CytoSettings
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.ComponentModel.Design
Namespace GUI
''' <summary>
''' Drop-down list of detector channels. Item i is the text of _channels(i), so the list and the
''' items must stay in the same order.
''' </summary>
Public Class ctrlChannelComboBox
    Inherits ComboBox

    Public Event ChannelSelected(ByRef channel As ChannelWrapper)

    Private _channels As New List(Of ChannelWrapper)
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

        ' These placeholder items have no entries in _channels, so each one is drawn with a blank
        ' 15x15 image.
        Me.Items.Add("FWS")
        Me.Items.Add("SWS")
        Me.Items.Add("FL Red")
        Me.Items.Add("Etc..")
    End Sub

    Public Sub New(ByRef channels As List(Of ChannelWrapper))
        Me.DrawMode = DrawMode.OwnerDrawFixed
        Me.DropDownStyle = ComboBoxStyle.DropDownList
        ' The caller's list object is kept, not copied, so later changes to that list affect image
        ' lookup and selection.
        _channels = channels
        For Each chan In _channels
            Me.Items.Add(chan.ToString)
        Next
        Me.DisableEvents = False
    End Sub

    Public Sub Initialize(ByVal channels As List(Of ChannelWrapper))
        Me._channels = channels
        ' Clearing the items can change the selection, so events are suppressed during the
        ' rebuild. The Finally block always leaves DisableEvents False, whatever it was before.
        Me.DisableEvents = True
        Try
            Me.Items.Clear()
            For Each chan In _channels
                Me.Items.Add(chan.ToString)
            Next
        Finally
            Me.DisableEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Draws the style of the items in the ctrlChannel
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()

        Dim item As ToolStripMenuItem
        If e.Index = -1 Then
            item = New ToolStripMenuItem("Channels")
            item.ImageTransparentColor = Color.Black
        Else
            item = New ToolStripMenuItem(CStr(Me.Items(e.Index)))
        End If
        item.Image = getChannelImage(item.Text)
        e.Graphics.DrawImage(item.Image, e.Bounds.Left, e.Bounds.Top, item.Image.Width, item.Image.Height)
        ' Text follows the image with a 3-pixel gap. For a 32-wide line sample it starts 35 pixels
        ' in.
        e.Graphics.DrawString(item.Text, e.Font, New SolidBrush(e.ForeColor), e.Bounds.Left + item.Image.Width + 3, e.Bounds.Top + 2)

        MyBase.OnDrawItem(e)
    End Sub

    ''' <summary>
    ''' Creates an image based on the name of the channel
    ''' </summary>
    ''' <param name="channelName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getChannelImage(ByVal channelName As String) As Object
        If channelName = "Channels" Then
            Return My.Resources.Channels
        End If

        ' The match is by ToString text, so the first channel with a given name wins.
        For Each chan In _channels
            'found channel in list
            If chan.ToString = channelName Then
                Dim resImg As New Bitmap(32, 15)
                Dim g As Graphics = Graphics.FromImage(resImg)

                'setup brush and pen
                Dim b As New SolidBrush(chan.DefaultColor)
                Dim p As New Pen(b, 2)
                p.StartCap = LineCap.Round
                p.EndCap = LineCap.Round
                If chan.DefaultLineType = LineTypeEnum.stripe Then
                    p.DashStyle = Drawing2D.DashStyle.Dash
                    p.DashCap = DashCap.Round
                    ' Dash lengths scale with the pen width of 2, giving 10-pixel dashes and
                    ' 4-pixel gaps.
                    p.DashPattern = New Single() {5, 2}
                End If

                'paint it
                g.DrawLine(p, New Point(0, resImg.Height / 2), New Point(resImg.Width, resImg.Height / 2))
                b.Dispose()
                p.Dispose()
                g.Dispose()
                Return resImg
            End If
        Next
        'default bitmap (nothing found channel)
        Return New Bitmap(15, 15)
    End Function

    ''' <summary>
    ''' Searches the items in this comboBox for the string that contains the given name
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function getItemIndex(ByVal name As String) As Integer
        For i As Integer = 0 To Me.Items.Count - 1
            ' The match is a case-insensitive substring test, and the first hit wins, so "FL"
            ' finds "FL Red". An empty name matches item 0.
            If CType(Me.Items(i), String).ToUpper.Contains(name.ToUpper) Then
                Return i
            End If
        Next
        Return -1
    End Function


#End Region

#Region "Properties"

    Protected Overrides Sub OnSelectedValueChanged(ByVal e As System.EventArgs)
        ' The base runs first, so SelectedValueChanged handlers run before ChannelSelected. The
        ' placeholder items have no channel to report.
        MyBase.OnSelectedValueChanged(e)
        If Me.CanRaiseEvents And Not Me.DisableEvents AndAlso Me.SelectedIndex < _channels.Count Then
            RaiseEvent ChannelSelected(_channels(Me.SelectedIndex))
        End If
    End Sub

    Public ReadOnly Property selectedChannel() As ChannelWrapper
        Get
            ' This needs a selected index within _channels.
            Return _channels(Me.SelectedIndex)
        End Get
    End Property

#End Region

End Class
End Namespace
