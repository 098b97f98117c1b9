' Stands in for Xceed AvalonDock's LayoutRoot and its Descendents() extension: the top of a layout
' with the RootPanel (its XAML content), the RightSide auto-hide side and the active content.
Imports System.Runtime.CompilerServices
Imports System.Windows.Markup

Namespace Xceed.Wpf.AvalonDock.Layout

    <ContentProperty("RootPanel")>
    Public Class LayoutRoot
        Inherits LayoutElement
        Implements ILayoutContainer

        Private _rootPanel As LayoutPanel
        Private _rightSide As LayoutAnchorSide

        Public Property ActiveContent As LayoutContent

        Public Property RootPanel As LayoutPanel
            Get
                Return _rootPanel
            End Get
            Set(value As LayoutPanel)
                _rootPanel = Adopt(_rootPanel, value)
            End Set
        End Property

        Public Property RightSide As LayoutAnchorSide
            Get
                Return _rightSide
            End Get
            Set(value As LayoutAnchorSide)
                _rightSide = Adopt(_rightSide, value)
            End Set
        End Property

        Private Function Adopt(Of T As LayoutElement)(old As T, value As T) As T
            If old IsNot Nothing Then old.Parent = Nothing
            If value IsNot Nothing Then value.Parent = Me
            Return value
        End Function

        Public ReadOnly Property Children As IEnumerable(Of ILayoutElement) Implements ILayoutContainer.Children
            Get
                Return New ILayoutElement() {_rootPanel, _rightSide}.Where(Function(c) c IsNot Nothing).ToList()
            End Get
        End Property

        Public ReadOnly Property ChildrenCount As Integer Implements ILayoutContainer.ChildrenCount
            Get
                Return Children.Count
            End Get
        End Property

        Public Sub RemoveChild(element As ILayoutElement) Implements ILayoutContainer.RemoveChild
            If element Is _rootPanel Then RootPanel = Nothing
            If element Is _rightSide Then RightSide = Nothing
        End Sub
    End Class

    Public Module LayoutExtensions

        ''' <summary>Every element below this one, depth first.</summary>
        <Extension>
        Public Iterator Function Descendents(element As ILayoutElement) As IEnumerable(Of ILayoutElement)
            Dim container = TryCast(element, ILayoutContainer)
            If container Is Nothing Then Return
            For Each child In container.Children
                Yield child
                For Each d In child.Descendents()
                    Yield d
                Next
            Next
        End Function
    End Module

End Namespace
