Imports System.Windows.Data

Namespace Wpf

	''' <summary>
	''' The view over the thumbnail list. A CollectionViewSource makes it when its CollectionViewType
	''' names this class; Refresh re-runs the source's Filter.
	''' </summary>
	Public Class DataVirtualizationCollectionView
		Inherits ListCollectionView

		Public Sub New(ByVal list As IList)
			MyBase.New(list)
		End Sub

	End Class

End Namespace
