' Defines an abstract set type that is built from other sets. Subclasses supply the ChildSets
' list, and each constructor only passes its arguments unchanged to the matching CytoSet
' constructor, so all setup happens in the base class.
Imports System.Drawing

Namespace Data.Analysis
    <Serializable>
    Public MustInherit Class CompositeSet
        Inherits CytoSet
        Public MustOverride ReadOnly Property ChildSets() As List(Of CytoSet)

        Public Sub New(name As String, type As cytoSetType, myColor As Color)
            MyBase.New(name, type, myColor)
        End Sub

        Public Sub New(name As String, type As cytoSetType, myColor As Color, datafile As DataFileWrapper)
            MyBase.New(name, type, myColor, datafile)
        End Sub

        Public Sub New(name As String, type As cytoSetType, myColor As Color, datafile As DataFileWrapper, listId As Integer, vis As Boolean)
            MyBase.New(name, type, myColor, datafile, listId, vis)
        End Sub
    End Class
End Namespace
