' Shows log text in a rich text box, in color and optionally with a timestamp, and sends each
' message to log4net. The text comes from messenger objects. init connects each non-null
' messenger's text and clear events to AppendText and Clear. Close later disconnects them using
' the stored list, so it detaches only what init attached. AppendText writes directly when called
' on the box's own thread and queues the write with BeginInvoke from other threads.
Imports log4net
Namespace GUI
Public Class TerminalControl
    Private _log As ILog = log4net.LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Wraps the single messenger in a list so the list overload does all the wiring.
    ''' </summary>
    Public Sub init(ByVal TextGeneratingObject As TerminalTextMessenger, logName As String)
        Dim tmpList As New List(Of TerminalTextMessenger)
        tmpList.Add(TextGeneratingObject)
        Me.init(tmpList, logName)
    End Sub

    Public Sub init(ByVal TextGeneratingObject() As TerminalTextMessenger, logname As String)
        Dim tmpList As New List(Of TerminalTextMessenger)
        tmpList.AddRange(TextGeneratingObject)
        Me.init(tmpList, logname)
    End Sub

    Private _TextGeneratingObjects As List(Of TerminalTextMessenger) = New List(Of TerminalTextMessenger)

    Public Sub init(ByVal TextGeneratingObject As List(Of TerminalTextMessenger), logName As String)
        ' The logger name is the class's full name plus logName, so each terminal logs under its
        ' own child logger.
        _log = LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType.FullName & "." & logName)
        ' The list reference is kept as given, and Close detaches from whatever it holds at that
        ' time.
        _TextGeneratingObjects = TextGeneratingObject
        If Not Equals(Nothing, TextGeneratingObject) Then
            For objectIndex = 0 To TextGeneratingObject.Count - 1
                If Not Equals(Nothing, TextGeneratingObject(objectIndex)) Then
                    AddHandler TextGeneratingObject(objectIndex).newTerminalTextMessage, AddressOf AppendText
                    AddHandler TextGeneratingObject(objectIndex).ClearTerminal, AddressOf Clear
                End If
            Next
        End If
    End Sub

#Region "CustomizedEvents"
    Public Event Connect(ByVal b As Boolean)

    Public Event KeyPressed(ByVal k As Char)

    Public Event MessagePrinted()
#End Region

    Public Const MAX_TERMINAL_TEXT_LENGTH As Integer = 100000 'characters

    Public Delegate Sub Callback()

    Public Sub AppendText(ByVal s As String, ByVal newline As Boolean, ByVal c As Color)
        ' The log level follows the color: Red gives Error, White and the gray shades give Debug,
        ' and any other color gives Info.
        If c = Drawing.Color.Red Then
            _log.Error(s)
        ElseIf c = Drawing.Color.White OrElse c = Drawing.Color.LightGray OrElse c = Drawing.Color.Gray Then
            _log.Debug(s)
        Else
            _log.Info(s)
        End If
        Try
            If Not TextboxTerminal.InvokeRequired Then
                AppendToTerminalImpl(s, newline, c)
                RaiseEvent MessagePrinted()
            Else
                Dim d As New Callback(Sub() AppendToTerminalImpl(s, newline, c))
                ' Writes are queued only while the box is alive and has a handle. MessagePrinted
                ' fires once the write is queued, before the text actually appears.
                If Not TextboxTerminal.IsDisposed And TextboxTerminal.IsHandleCreated Then
                    TextboxTerminal.BeginInvoke(d)
                    RaiseEvent MessagePrinted()
                End If
            End If
        Catch ex As Exception
            _log.Error("Error appending text to terminal", ex)
        End Try

    End Sub

    Private Sub AppendToTerminalImpl(ByVal s As String, ByVal newline As Boolean, ByVal c As Color)
        ' Past the limit, only the last 1024 characters are kept. For example, at 100001
        ' characters the text restarts at index 98977. Assigning Text keeps plain text, so earlier
        ' colors are lost.
        If TextboxTerminal.TextLength > MAX_TERMINAL_TEXT_LENGTH Then
            TextboxTerminal.Text = TextboxTerminal.Text.Substring(TextboxTerminal.TextLength - 1024)
            TextboxTerminal.ClearUndo()
        End If
        ' Moving the caret to the end with an empty selection makes SelectionColor apply to the
        ' text appended next.
        TextboxTerminal.Select(TextboxTerminal.TextLength, 0)
        TextboxTerminal.SelectionColor = c

        If newline Then

            ' A timestamp prefix and CRLF are added only when newline is true. Otherwise s
            ' continues the current line.
            s = Now.ToLongTimeString() & ": " & s & vbCrLf
        End If

        TextboxTerminal.AppendText(s)
    End Sub

    Private Sub ToolStripButtonClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        TextboxTerminal.Clear()
    End Sub

    Public Sub Clear()
        If (TextboxTerminal.InvokeRequired) Then
            Try
                ' Any exception from queuing the clear is swallowed.
                TextboxTerminal.BeginInvoke(New Callback(Sub() TextboxTerminal.Clear()))
            Catch ex As Exception
            End Try
        Else
            TextboxTerminal.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Detaches the newTerminalTextMessage and ClearTerminal handlers.
    ''' </summary>
    Public Sub Close()
        If Equals(Nothing, _TextGeneratingObjects) Then Return
        For Each txtMessager As TerminalTextMessenger In _TextGeneratingObjects
            Try
                RemoveHandler txtMessager.newTerminalTextMessage, AddressOf AppendText
                RemoveHandler txtMessager.ClearTerminal, AddressOf Clear
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub TextboxTerminal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextboxTerminal.KeyPress
        RaiseEvent KeyPressed(e.KeyChar)
    End Sub


    Private Sub TextboxTerminal_MouseDown(sender As Object, e As MouseEventArgs) Handles TextboxTerminal.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            ' A middle click switches the vertical scrollbar on or off.
            If TextboxTerminal.ScrollBars = RichTextBoxScrollBars.None Then
                TextboxTerminal.ScrollBars = RichTextBoxScrollBars.Vertical
            Else
                TextboxTerminal.ScrollBars = RichTextBoxScrollBars.None
            End If

        End If

    End Sub
End Class
End Namespace
