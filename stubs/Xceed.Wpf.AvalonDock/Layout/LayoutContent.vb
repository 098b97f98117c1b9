' Stands in for Xceed AvalonDock's LayoutContent, LayoutAnchorable and LayoutDocument: a titled pane
' holding a Content; Close raises Closing and, unless cancelled, takes the pane out of its parent.
Imports System.ComponentModel
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace Xceed.Wpf.AvalonDock.Layout

    <ContentProperty("Content")>
    Public MustInherit Class LayoutContent
        Inherits LayoutElement

        Public Property Title As String
        Public Property ContentId As String
        Public Property Content As Object
        Public Property CanClose As Boolean = True
        Public Property CanFloat As Boolean = True
        Public Property IsSelected As Boolean
        Public Property IconSource As ImageSource

        Public Event Closing As EventHandler(Of CancelEventArgs)

        Private _isActive As Boolean

        ''' <summary>Activating a content makes it the ActiveContent of its LayoutRoot.</summary>
        Public Property IsActive As Boolean
            Get
                Return _isActive
            End Get
            Set(value As Boolean)
                _isActive = value
                Dim r = Root()
                If r Is Nothing Then Return
                If value Then
                    r.ActiveContent = Me
                ElseIf r.ActiveContent Is Me Then
                    r.ActiveContent = Nothing
                End If
            End Set
        End Property

        Public Sub Close()
            Dim e As New CancelEventArgs()
            RaiseEvent Closing(Me, e)
            If e.Cancel Then Return
            If IsActive Then IsActive = False
            If Parent IsNot Nothing Then Parent.RemoveChild(Me)
        End Sub
    End Class

    Public Class LayoutAnchorable
        Inherits LayoutContent

        Public Property CanHide As Boolean = True
        Public Property CanAutoHide As Boolean = True
        Public Property AutoHideWidth As Double
        Public Property AutoHideMinWidth As Double
    End Class

    Public Class LayoutDocument
        Inherits LayoutContent
    End Class

End Namespace
