' Stands in for Xceed AvalonDock's layout groups: LayoutPanel, LayoutAnchorablePaneGroup,
' LayoutAnchorablePane, LayoutDocumentPane, LayoutAnchorSide and LayoutAnchorGroup.
Imports System.Windows
Imports System.Windows.Controls

Namespace Xceed.Wpf.AvalonDock.Layout

    Public Class LayoutPanel
        Inherits LayoutGroup(Of ILayoutElement)
        Public Property Orientation As Orientation
    End Class

    Public Class LayoutAnchorablePaneGroup
        Inherits LayoutGroup(Of LayoutAnchorablePane)
        Public Property Orientation As Orientation
    End Class

    Public Class LayoutAnchorablePane
        Inherits LayoutGroup(Of LayoutAnchorable)
        Public Property DockWidth As New GridLength(1.0, GridUnitType.Star)
    End Class

    Public Class LayoutDocumentPane
        Inherits LayoutGroup(Of LayoutContent)
    End Class

    Public Class LayoutAnchorSide
        Inherits LayoutGroup(Of LayoutAnchorGroup)
    End Class

    Public Class LayoutAnchorGroup
        Inherits LayoutGroup(Of LayoutAnchorable)
    End Class

End Namespace
