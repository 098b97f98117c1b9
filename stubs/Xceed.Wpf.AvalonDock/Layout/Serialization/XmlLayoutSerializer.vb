' Stands in for Xceed AvalonDock's XmlLayoutSerializer: writes the layout of a DockingManager as XML
' and reads it back into a new LayoutRoot, where each content gets the Content of the old one with
' the same ContentId.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Linq

Namespace Xceed.Wpf.AvalonDock.Layout.Serialization

    Public Class XmlLayoutSerializer

        Private Shared ReadOnly SavedProperties As String() = {"Orientation", "DockWidth", "Title", "ContentId", "CanClose",
            "CanFloat", "IsSelected", "CanHide", "CanAutoHide", "AutoHideWidth", "AutoHideMinWidth"}

        Private ReadOnly _manager As DockingManager

        Public Sub New(manager As DockingManager)
            _manager = manager
        End Sub

        Public Sub Serialize(stream As Stream)
            ToXml(_manager.Layout, "LayoutRoot").Save(stream)
        End Sub

        Public Sub Deserialize(stream As Stream)
            Dim oldContents = _manager.Layout.Descendents().OfType(Of LayoutContent)().
                Where(Function(c) c.ContentId IsNot Nothing).ToLookup(Function(c) c.ContentId, Function(c) c.Content)
            Dim root = CType(FromXml(XElement.Load(stream), GetType(LayoutRoot)), LayoutRoot)
            For Each c In root.Descendents().OfType(Of LayoutContent)()
                If c.ContentId IsNot Nothing AndAlso oldContents.Contains(c.ContentId) Then c.Content = oldContents(c.ContentId).First()
            Next
            _manager.Layout = root
        End Sub

        Private Shared Function ToXml(element As ILayoutElement, name As String) As XElement
            Dim x As New XElement(name)
            For Each p In SavedProperties
                Dim pi = element.GetType().GetProperty(p)
                Dim value = pi?.GetValue(element)
                If value IsNot Nothing Then x.SetAttributeValue(p, TypeDescriptor.GetConverter(pi.PropertyType).ConvertToInvariantString(value))
            Next
            Dim root = TryCast(element, LayoutRoot)
            If root IsNot Nothing Then
                If root.RootPanel IsNot Nothing Then x.Add(ToXml(root.RootPanel, "RootPanel"))
                If root.RightSide IsNot Nothing Then x.Add(ToXml(root.RightSide, "RightSide"))
            ElseIf TypeOf element Is ILayoutContainer Then
                For Each child In CType(element, ILayoutContainer).Children
                    x.Add(ToXml(child, child.GetType().Name))
                Next
            End If
            Return x
        End Function

        Private Shared Function FromXml(x As XElement, type As Type) As ILayoutElement
            Dim element = CType(Activator.CreateInstance(type), ILayoutElement)
            For Each a In x.Attributes()
                Dim pi = type.GetProperty(a.Name.LocalName)
                If pi IsNot Nothing AndAlso pi.CanWrite Then pi.SetValue(element, TypeDescriptor.GetConverter(pi.PropertyType).ConvertFromInvariantString(a.Value))
            Next
            For Each cx In x.Elements()
                Select Case cx.Name.LocalName
                    Case "RootPanel"
                        CType(element, LayoutRoot).RootPanel = FromXml(cx, GetType(LayoutPanel))
                    Case "RightSide"
                        CType(element, LayoutRoot).RightSide = FromXml(cx, GetType(LayoutAnchorSide))
                    Case Else
                        Dim childType = GetType(LayoutElement).Assembly.GetType("Xceed.Wpf.AvalonDock.Layout." & cx.Name.LocalName)
                        If childType IsNot Nothing Then
                            CType(type.GetProperty("Children").GetValue(element), IList).Add(FromXml(cx, childType))
                        End If
                End Select
            Next
            Return element
        End Function
    End Class

End Namespace
