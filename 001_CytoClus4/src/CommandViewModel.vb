' Wraps a delegate as a WPF command: Execute passes the command parameter straight to the delegate
' given at construction, and CanExecute always answers True, so bound controls stay enabled.
Imports System
Imports System.Windows.Input

Public Class CommandViewModel
    Implements ICommand

    Public Sub New(action As Action(Of Object))
        _action = action

    End Sub

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True

    End Function

    Public Event CanExecuteChanged(sender As Object, e As EventArgs) Implements ICommand.CanExecuteChanged

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        _action.Invoke(parameter)
    End Sub

    Private ReadOnly _action As Action(Of Object)

End Class
