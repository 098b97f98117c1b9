' Stands in for Xceed DataGrid's DataGridControl: an ItemsControl whose Columns are made from the
' DataTable behind its ItemsSource, with the selection, current item and group levels the app reads.
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/datagrid", "Xceed.Wpf.DataGrid")>

Namespace Xceed.Wpf.DataGrid

    Public Enum SelectionUnit
        Row
        Cell
    End Enum

    Public Class DataGridControl
        Inherits ItemsControl

        Public Property SelectionMode As SelectionMode
        Public Property SelectionUnit As SelectionUnit
        Public Property CurrentItem As Object
        Public ReadOnly Property Columns As New ColumnCollection
        Public ReadOnly Property SelectedCellRanges As New List(Of SelectionCellRange)

        ''' <summary>One level per group description of the view, titled by its field.</summary>
        Public ReadOnly Property GroupLevelDescriptions As IList(Of GroupLevelDescription)
            Get
                Dim view = TryCast(ItemsSource, CollectionView)
                If view Is Nothing OrElse view.GroupDescriptions Is Nothing Then Return New List(Of GroupLevelDescription)
                Return view.GroupDescriptions.OfType(Of PropertyGroupDescription)().
                    Select(Function(g) New GroupLevelDescription With {.Title = g.PropertyName}).ToList()
            End Get
        End Property

        Protected Overrides Sub OnItemsSourceChanged(oldValue As IEnumerable, newValue As IEnumerable)
            MyBase.OnItemsSourceChanged(oldValue, newValue)
            Columns.Clear()
            Dim view = TryCast(newValue, CollectionView)
            Dim table = TryCast(If(view IsNot Nothing, view.SourceCollection, newValue), DataView)?.Table
            If table Is Nothing Then Return
            For Each c As DataColumn In table.Columns
                Columns.Add(New Column With {.FieldName = c.ColumnName, .Title = c.Caption, .VisiblePosition = Columns.Count})
            Next
        End Sub
    End Class

    Public Class ColumnCollection
        Inherits ObservableCollection(Of ColumnBase)

        Default Public Overloads ReadOnly Property Item(fieldName As String) As ColumnBase
            Get
                Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class

    Public MustInherit Class ColumnBase
        Public Property FieldName As String
        Public Property Title As String
        Public Property CellContentStringFormat As String
        Public Property [ReadOnly] As Boolean
        Public Property Visible As Boolean = True
        Public Property Width As Double = 125
        Public Property VisiblePosition As Integer
    End Class

    Public Class Column
        Inherits ColumnBase
    End Class

    Public Class GroupLevelDescription
        Public Property Title As Object
    End Class

    Public Structure SelectionRange
        Public Property StartIndex As Integer
        Public Property EndIndex As Integer
    End Structure

    Public Structure SelectionCellRange
        Public Property ItemRange As SelectionRange
    End Structure

End Namespace
