' Adds a ShowDialog extension for WinForms file dialogs that runs them through a
' FileDialogControlBase. It sets the control's mode to save or open from the dialog type, and any
' result other than OK comes back as Ignore.
Imports SolraVik.GUI
Imports SolraVik.Win32Types

Namespace GUI
Public Module Extensions
    
    ''' <summary>
    ''' Overload ShowDialog made for Excel
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ShowDialog(ByVal fdlg As System.Windows.Forms.FileDialog, ctrl As FileDialogControlBase,owner As IWin32Window) As System.Windows.Forms.DialogResult
        ctrl.FileDlgType = If(TypeOf fdlg Is System.Windows.Forms.SaveFileDialog, FileDialogType.OFD_SAVE, FileDialogType.OFD_OPEN)

        If ctrl.ShowDialogExt(DirectCast(fdlg, FileDialog), owner) = DialogResult.OK Then
            Return DialogResult.OK
        Else
            Return DialogResult.Ignore
        End If
    End Function
End Module
End Namespace
