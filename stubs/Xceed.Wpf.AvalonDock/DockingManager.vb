' Stands in for Xceed AvalonDock's DockingManager: the control that holds a LayoutRoot (set as its
' XAML content) and tells the Content of the active LayoutContent.
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports Xceed.Wpf.AvalonDock.Layout

Namespace Xceed.Wpf.AvalonDock

    <ContentProperty("Layout")>
    Public Class DockingManager
        Inherits Control

        Public Property Layout As New LayoutRoot

        Public ReadOnly Property ActiveContent As Object
            Get
                If Layout Is Nothing OrElse Layout.ActiveContent Is Nothing Then Return Nothing
                Return Layout.ActiveContent.Content
            End Get
        End Property
    End Class

End Namespace
