Imports System.Collections.ObjectModel

Public Class FileInfoViewModel
    ''' <summary>
    ''' Created together with the view model and never replaced.
    ''' </summary>
    Private WithEvents _dataModel As New FileInfoDataModel
    Private ReadOnly _shownRows As New DataView(_dataModel.Table, FileInfoDataModel.SHOW_FIELD_COLUMN_NAME & " = True", "", DataViewRowState.CurrentRows)
    Private ReadOnly _menuItems As New ObservableCollection(Of FIV_GroupMenuItem)

    Public ReadOnly Property DataModel() As FileInfoDataModel
        Get
            Return _dataModel
        End Get
    End Property

    ''' <summary>
    ''' The rows whose ShowField is set: what the grid shows.
    ''' </summary>
    Public ReadOnly Property ShownRows As DataView
        Get
            Return _shownRows
        End Get
    End Property

    ''' <summary>
    ''' The grid's field chooser: a group per info group, a checkable item per field.
    ''' </summary>
    Public ReadOnly Property MenuItems As ObservableCollection(Of FIV_GroupMenuItem)
        Get
            Return _menuItems
        End Get
    End Property

    ''' <summary>
    ''' Called by a field's menu item; o is the item's new check state.
    ''' </summary>
    Public Sub UpdateVisibility(name As String, o As Object)
        _dataModel.SetVisibility(name, CBool(o))
    End Sub

    Private Sub TableChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _dataModel.PropertyChanged
        _menuItems.Clear()
        For Each grp In _dataModel.Table.Rows.Cast(Of DataRow).GroupBy(Function(r) r(FileInfoDataModel.GROUP_COLUMN_NAME).ToString())
            Dim items As New ObservableCollection(Of FIV_MenuItem)(grp.Select(Function(r) New FIV_MenuItem(Me, r(FileInfoDataModel.NAME_COLUMN_NAME).ToString(), CBool(r(FileInfoDataModel.SHOW_FIELD_COLUMN_NAME)))))
            _menuItems.Add(New FIV_GroupMenuItem(grp.Key, items))
        Next
    End Sub
End Class
