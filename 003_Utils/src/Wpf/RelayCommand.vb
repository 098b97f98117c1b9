Imports System.Windows.Input

Namespace Wpf

	''' <summary>
	''' An ICommand that calls the given delegates. CanExecuteChanged is raised only through
	''' RaiseCanExecuteChanged.
	''' </summary>
	Public Class RelayCommand
		Implements ICommand

		Private _execute As Action(Of Object)
		Private _canExecute As Predicate(Of Object)

		Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

		Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Predicate(Of Object))
			_execute = execute
			_canExecute = canExecute
		End Sub

		Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
			Return _canExecute IsNot Nothing AndAlso _canExecute(parameter)
		End Function

		Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
			_execute(parameter)
		End Sub

		Public Sub RaiseCanExecuteChanged(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent CanExecuteChanged(sender, e)
		End Sub

		''' <summary>
		''' Lets go of the delegates and the listeners, so the command no longer keeps its owner or
		''' the bound controls alive; it can no longer execute.
		''' </summary>
		Public Sub Destroy()
			_execute = Nothing
			_canExecute = Nothing
			CanExecuteChangedEvent = Nothing
		End Sub

	End Class

End Namespace
