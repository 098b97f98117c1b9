' Stands in for Xceed DataGrid's DataGridCollectionView and DataGridGroupDescription: a view over a
' list (a DataView here) with grouping by field and a Filter predicate.
Imports System.Windows.Data

Namespace Xceed.Wpf.DataGrid

    Public Class DataGridCollectionView
        Inherits ListCollectionView

        Public Sub New(source As IList)
            MyBase.New(source)
        End Sub
    End Class

    Public Class DataGridGroupDescription
        Inherits PropertyGroupDescription

        Public Sub New(propertyName As String)
            MyBase.New(propertyName)
        End Sub
    End Class

End Namespace
