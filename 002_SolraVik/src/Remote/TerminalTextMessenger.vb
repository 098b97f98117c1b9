''' <summary>
''' Something that writes coloured lines to a terminal (TerminalControl shows them).
''' </summary>
Public Interface TerminalTextMessenger
    Event ClearTerminal()
    Event newTerminalTextMessage(s As String, newline As Boolean, c As Color)
End Interface
