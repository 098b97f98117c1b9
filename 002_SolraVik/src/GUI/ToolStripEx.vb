' Extends ToolStrip so that, on message 33 (the WM_MOUSEACTIVE constant), a strip that can take
' focus but lacks it focuses itself before the base class handles the message.
Namespace GUI
Public Class ToolStripEx
    Inherits ToolStrip

    Private Const WM_MOUSEACTIVE As Int32 = 33

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If (m.Msg = WM_MOUSEACTIVE AndAlso Me.CanFocus AndAlso Not Me.Focused) Then
            Me.Focus()
        End If
        MyBase.WndProc(m)
    End Sub
End Class
End Namespace
