' Gives a form its own caption bar, edge resizing and MDI docking. WndProc answers the window's
' hit-test message so that the corners and edges resize the form. Pressing the mouse on the
' caption controls sends Windows a caption-click so the form moves. Double-clicking the caption,
' or the maximize button, toggles the maximized state. OnResize and OnPaint both call
' resizeFormRegions, which clips the content and caption panels using GripDrawSize. DockHandler
' detaches the form from the MDI parent given to the constructor, or reattaches it, and raises
' DockEvent with whether the form is now detached.
Namespace GUI
Public Class CustomForm

    ''' <summary>
    ''' Used together with ReleaseCapture in the caption mouse-down handler to hand a drag over to
    ''' Windows.
    ''' </summary>
    Declare Function SendMessage Lib "user32.dll" (hWnd As IntPtr, Msg As Integer, wParam As Integer, lParam As Integer) As Integer
    Declare Function ReleaseCapture Lib "user32.dll" () As Boolean
    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN with HT_CAPTION makes Windows treat the press as a press on a title
    ''' bar and start a move.
    ''' </summary>
    Public Const WM_NCLBUTTONDOWN As Integer = &HA1
    Public Const HT_CAPTION As Integer = &H2
    ''' <summary>
    ''' Remembers the parent so DockHandler can reattach the form later; it is Nothing when the
    ''' parameterless constructor was used.
    ''' </summary>
    Private _mdiParentPlaceHolder As Form

    ''' <summary>
    ''' Pixel width of the corner zones and the bottom edge in hit testing; the top, left and right
    ''' edges use GripSize instead.
    ''' </summary>
    Private Const bordersize As Integer = 16
    Private Const wmNcHitTest As Integer = &H84
    ''' <summary>
    ''' Hit-test codes returned to Windows as the message result to pick a resize cursor and
    ''' direction.
    ''' </summary>
    Private Const htLeft As Integer = 10
    Private Const htRight As Integer = 11
    Private Const htTop As Integer = 12
    Private Const htTopLeft As Integer = 13
    Private Const htTopRight As Integer = 14
    Private Const htBottom As Integer = 15
    Private Const htBottomLeft As Integer = 16
    Private Const htBottomRight As Integer = 17

    ''' <summary>
    ''' Starts as DateTime.MinValue, so the first caption press is always accepted.
    ''' </summary>
    Private doubleclicktime As DateTime

    Public Event DockEvent(value As Boolean)

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(value As String)
            MyBase.Text = value
            ' Mirrors the title into the caption label.
            LabelForm.Text = value
        End Set
    End Property

    ''' <summary>
    ''' make it possible to set an image
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FormImage() As Image
        Get
            Return Me.Label1.Image
        End Get
        Set(ByVal value As Image)
            Me.Label1.Image = value
        End Set
    End Property

    Public Sub New(mdiParent As Form)
        InitializeComponent()
        _mdiParentPlaceHolder = mdiParent
        ' Setting MdiParent here makes the form a child at once, which DockHandler later toggles.
        Me.MdiParent = mdiParent
    End Sub

    <DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Maximized forms skip the custom hit test, so they cannot be resized from the edges.
        If m.Msg = wmNcHitTest And Not Me.WindowState = FormWindowState.Maximized Then
            ' lParam packs the screen point: the low 16 bits are X and the next 16 are Y, so
            ' &H00C80064 gives (100, 200).
            Dim pos As Point = New Point(CInt(m.LParam.ToInt64() And &HFFFF), CInt((m.LParam.ToInt64() And &HFFFF0000) >> 16))
            pos = Me.PointToClient(pos)
            ' Corners are tested before edges, so they win where zones overlap; mirrored layouts
            ' swap left and right. In a 400x300 client, (390, 290) meets X >= 384 and Y >= 284 and
            ' gives bottom-right.
            If pos.X >= Me.ClientSize.Width - bordersize AndAlso pos.Y >= Me.ClientSize.Height - bordersize AndAlso Me.ClientSize.Height >= bordersize Then
                m.Result = CType(If(Me.IsMirrored, htBottomLeft, htBottomRight), IntPtr)
            ElseIf pos.X <= bordersize AndAlso pos.Y >= Me.ClientSize.Height - bordersize AndAlso Me.ClientSize.Height >= bordersize Then
                m.Result = CType(If(Me.IsMirrored, htBottomRight, htBottomLeft), IntPtr)
            ElseIf pos.X <= bordersize AndAlso pos.Y <= bordersize AndAlso Me.ClientSize.Height >= bordersize Then
                m.Result = CType(If(Me.IsMirrored, htTopRight, htTopLeft), IntPtr)
            ElseIf pos.X >= Me.ClientSize.Width - bordersize AndAlso pos.Y <= bordersize AndAlso Me.ClientSize.Height >= bordersize Then
                m.Result = CType(If(Me.IsMirrored, htTopLeft, htTopRight), IntPtr)
            ElseIf pos.Y <= Me.GripSize AndAlso Me.ClientSize.Height >= Me.GripSize Then
                m.Result = CType(htTop, IntPtr)
            ElseIf pos.Y >= Me.ClientSize.Height - bordersize AndAlso Me.ClientSize.Height >= bordersize Then
                m.Result = CType(htBottom, IntPtr)
            ElseIf pos.X <= Me.GripSize AndAlso Me.ClientSize.Height >= Me.GripSize Then
                m.Result = CType(htLeft, IntPtr)
            ElseIf pos.X >= Me.ClientSize.Width - Me.GripSize AndAlso Me.ClientSize.Height >= Me.GripSize Then
                m.Result = CType(htRight, IntPtr)
            Else
                ' Points outside every grip zone get the default hit result.
                MyBase.WndProc(m)
            End If
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the caption toggles maximized state, like the maximize button.
    ''' </summary>
    Private Sub PanelFormControls_DoubleClick(sender As Object, e As EventArgs) Handles PanelFormControls.DoubleClick
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        Else
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    <DebuggerStepThrough()>
    Private Sub FormPanelControls_MouseDown(sender As Object, e As MouseEventArgs) Handles PanelFormControls.MouseDown, LabelForm.MouseDown, TableLayoutPanelFormText.MouseDown, Label1.MouseDown
        'prevent the doubleclick also to push the button
        If DateDiff(DateInterval.Second, doubleclicktime, Date.Now()) >= 1 OrElse (Date.Now - doubleclicktime).Milliseconds >= 250 Then
            doubleclicktime = Date.Now
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' Capture is released first so that Windows can take over the mouse for the move.
                ReleaseCapture()
                SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HT_CAPTION, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' this part adds a dropshadow
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Const CS_DROPSHADOW = &H20000
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        <DebuggerStepThrough()>
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds the drop-shadow class style to whatever styles the base form sets.
            cp.ClassStyle = cp.ClassStyle Or CS_DROPSHADOW
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' this below prevents flickering
    ''' </summary>
    ''' <remarks></remarks>
    Public Property GripSize As Integer = 6
    ''' <summary>
    ''' Inset in pixels used by resizeFormRegions for the content panel's clip and padding.
    ''' </summary>
    Public Property GripDrawSize As Integer = 3
    ''' <summary>
    ''' Starts signalled and acts as a guard so that OnPaint does not re-enter resizeFormRegions
    ''' while an update is running.
    ''' </summary>
    Private _singlePaintUpdate As New System.Threading.ManualResetEvent(True)
    Private Declare Function CreateRoundRectRgn Lib "Gdi32.dll" (
                        nLeftRect As Integer,
                        nTopRect As Integer,
                        nRightRect As Integer,
                        nBottomRect As Integer,
                        nWidthEllipse As Integer,
                        nHeightEllipse As Integer) As IntPtr

    <DebuggerStepThrough()>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' The base handler runs first so that Width and Height are current before the regions are
        ' rebuilt.
        MyBase.OnResize(e)
        resizeFormRegions()
    End Sub

    <DebuggerStepThrough()>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' WaitOne(0) returns at once; if the guard is reset, this paint skips the region update.
        If _singlePaintUpdate.WaitOne(0) Then
            _singlePaintUpdate.Reset()
            resizeFormRegions()
            _singlePaintUpdate.Set()
        End If
    End Sub

    <DebuggerStepThrough()>
    Private Sub resizeFormRegions()
        ' The second point acts as the size. For a 400x300 form with a 30-pixel caption, this
        ' gives a rectangle at (3, 0) of size 394x267.
        Me.PanelForm.Region =
                New System.Drawing.Region(New Rectangle(
                                              New Point(GripDrawSize, 0),
                                              New Point(
                                                  Width - GripDrawSize * 2,
                                                  Height - GripDrawSize - PanelFormControls.Height)))
        ' Trims one pixel from the caption panel's top and left.
        Me.PanelFormControls.Region =
                New System.Drawing.Region(New Rectangle(
                                              New Point(1, 1),
                                              New Point(
                                                  PanelFormControls.Width - 1,
                                                  PanelFormControls.Height
                                                  )))

        ' The padding matches the clipped inset so that child controls stay inside the visible
        ' region.
        Me.PanelForm.Padding = New Padding(GripDrawSize, 0, GripDrawSize, GripDrawSize)
    End Sub

    <DebuggerStepThrough()>
    Private Sub ButtonFormClose_Click(sender As Object, e As EventArgs) Handles ButtonFormClose.Click
        Me.Close()
    End Sub

    Private _showDockButton As Boolean = True
    ''' <summary>
    ''' make it possible to show the defock button
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DockButton As Boolean
        Get
            Return _showDockButton
        End Get
        Set(value As Boolean)
            ' The button's visibility follows the flag both ways.
            If value Then
                Me.ButtonFormUndock.Visible = True
            Else
                Me.ButtonFormUndock.Visible = False
            End If
            _showDockButton = value
        End Set
    End Property

    <DebuggerStepThrough()>
    Private Sub ButtonFormUndock_Click(sender As Object, e As EventArgs) Handles ButtonFormUndock.Click
        DockHandler()
    End Sub

    Private Sub DockHandler()
        ' Toggles between attached to the remembered parent and detached.
        If Not Me.IsMdiChild Then
            Me.MdiParent = _mdiParentPlaceHolder
        Else
            Me.MdiParent = Nothing
        End If

        ' The icon is chosen after the toggle and shows the action the next click will take.
        If Me.IsMdiChild Then
            Me.ButtonFormUndock.Image = My.Resources.Dock
        Else
            Me.ButtonFormUndock.Image = My.Resources.Undock
        End If
        ' Passes True when the form is now detached from the MDI parent.
        RaiseEvent DockEvent(Not Me.IsMdiChild)
    End Sub

    Private Sub CustomForm_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The caption colour follows activation, using the system caption colours.
        PanelFormControls.BackColor = SystemColors.ActiveCaption
    End Sub

    Private Sub CustomForm_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        PanelFormControls.BackColor = SystemColors.InactiveCaption
    End Sub

    Private Sub ButtonFormMaximize_Click(sender As Object, e As EventArgs) Handles ButtonFormMaximize.Click
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        Else
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub PanelFormControls_Paint(sender As Object, e As PaintEventArgs) Handles PanelFormControls.Paint
    End Sub
End Class
End Namespace
