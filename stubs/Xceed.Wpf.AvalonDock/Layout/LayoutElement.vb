' Stands in for Xceed AvalonDock's layout model base (ILayoutElement, ILayoutContainer, LayoutElement,
' LayoutGroup): elements know their parent container; a group keeps its Children and sets their Parent.
Imports System.Collections.ObjectModel
Imports System.Windows.Markup

Namespace Xceed.Wpf.AvalonDock.Layout

    Public Interface ILayoutElement
        ReadOnly Property Parent As ILayoutContainer
    End Interface

    Public Interface ILayoutContainer
        Inherits ILayoutElement
        ReadOnly Property Children As IEnumerable(Of ILayoutElement)
        ReadOnly Property ChildrenCount As Integer
        Sub RemoveChild(element As ILayoutElement)
    End Interface

    Public MustInherit Class LayoutElement
        Implements ILayoutElement

        Private _parent As ILayoutContainer

        Public Property Parent As ILayoutContainer Implements ILayoutElement.Parent
            Get
                Return _parent
            End Get
            Friend Set(value As ILayoutContainer)
                _parent = value
            End Set
        End Property

        ''' <summary>The LayoutRoot above this element, Nothing when it is not in a layout.</summary>
        Friend Function Root() As LayoutRoot
            Dim e As ILayoutElement = Me
            While e IsNot Nothing AndAlso Not TypeOf e Is LayoutRoot
                e = e.Parent
            End While
            Return e
        End Function
    End Class

    ''' <summary>Children that get this group as Parent when added and lose it when removed.</summary>
    Public Class LayoutChildren(Of T As ILayoutElement)
        Inherits ObservableCollection(Of T)

        Private ReadOnly _owner As ILayoutContainer

        Friend Sub New(owner As ILayoutContainer)
            _owner = owner
        End Sub

        Private Sub SetParent(item As T, parent As ILayoutContainer)
            Dim e = TryCast(item, LayoutElement)
            If e IsNot Nothing Then e.Parent = parent
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            SetParent(item, _owner)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            SetParent(Me(index), Nothing)
            MyBase.SetItem(index, item)
            SetParent(item, _owner)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            SetParent(Me(index), Nothing)
            MyBase.RemoveItem(index)
        End Sub

        Protected Overrides Sub ClearItems()
            For Each item As T In Items
                SetParent(item, Nothing)
            Next
            MyBase.ClearItems()
        End Sub
    End Class

    <ContentProperty("Children")>
    Public MustInherit Class LayoutGroup(Of T As ILayoutElement)
        Inherits LayoutElement
        Implements ILayoutContainer

        Public ReadOnly Property Children As LayoutChildren(Of T)

        Protected Sub New()
            Children = New LayoutChildren(Of T)(Me)
        End Sub

        Private ReadOnly Property ChildElements As IEnumerable(Of ILayoutElement) Implements ILayoutContainer.Children
            Get
                Return Children.Cast(Of ILayoutElement)()
            End Get
        End Property

        Public ReadOnly Property ChildrenCount As Integer Implements ILayoutContainer.ChildrenCount
            Get
                Return Children.Count
            End Get
        End Property

        Public Sub RemoveChild(element As ILayoutElement) Implements ILayoutContainer.RemoveChild
            Children.Remove(CType(element, T))
        End Sub
    End Class

End Namespace
