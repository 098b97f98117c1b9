' Builds the entries of a two-level menu: groups that carry a name and a list of items, and items
' that each own a command. Running an item's command calls the owning view model's
' UpdateVisibility with the item's display name and the command parameter. ChanCheck is fixed,
' True for items and False for groups, so bindings can tell the two apart.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Input

Public Class FIV_MenuItem
    Public Sub New(vm As FileInfoViewModel, dispName As String, showField As Boolean)
        _displayName = dispName
        _showField = showField
        ' The lambda captures the view model and name, so each item's command stays tied to its
        ' own entry.
        _command = New CommandViewModel(Sub(o) vm.UpdateVisibility(dispName, o))
    End Sub

    Private _displayName As String
    Public Property ShowField As Boolean
    Public ReadOnly Property ChanCheck As Boolean
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return _displayName
        End Get

    End Property
    Private _command As ICommand

    Public ReadOnly Property Command As ICommand
        Get
            Return _command
        End Get
    End Property

End Class
Public Class FIV_GroupMenuItem
    Public Sub New(dispName As String)
        _menuItems = New ObservableCollection(Of FIV_MenuItem)
        _displayName = dispName
    End Sub
    Public Sub New(dispName As String, ByVal submenu As ObservableCollection(Of FIV_MenuItem))
        ' The given collection is stored as is, so later changes to it show up in Children.
        _menuItems = submenu
        _displayName = dispName
    End Sub

    Private _displayName As String
    Private _menuItems As ObservableCollection(Of FIV_MenuItem)
    Public ReadOnly Property DisplayName As String
        Get
            Return _displayName
        End Get

    End Property

    Public ReadOnly Property ChanCheck As Boolean
        Get
            Return False
        End Get
    End Property
    Public Property Command As ICommand
    Public ReadOnly Property Children As ObservableCollection(Of FIV_MenuItem)
        Get
            Return _menuItems
        End Get
    End Property

End Class
