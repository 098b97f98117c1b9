Imports System.ComponentModel
Imports System.Windows.Threading

''' <summary>
''' Base of the side views' data models: raises PropertyChanged on the thread that made the model
''' (the UI thread), as MainWindow and WorkspaceController do.
''' </summary>
Public Class DataModel
    Implements INotifyPropertyChanged

    Private ReadOnly _dispatcher As Dispatcher = Dispatcher.CurrentDispatcher

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub DispatchPropertyChanged(ByVal propertyName As String)
        If Dispatcher.CurrentDispatcher Is _dispatcher Then
            SendPropertyChanged(propertyName)
        Else
            _dispatcher.BeginInvoke(Sub() SendPropertyChanged(propertyName))
        End If
    End Sub

    Protected Sub SendPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
