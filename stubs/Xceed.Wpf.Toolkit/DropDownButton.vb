' Stands in for the Xceed WPF Toolkit's DropDownButton: a button (its Content) that opens its
' DropDownContent; holds Content, DropDownContent and IsOpen.
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://schemas.xceed.com/wpf/xaml/toolkit", "Xceed.Wpf.Toolkit")>

Namespace Xceed.Wpf.Toolkit

    Public Class DropDownButton
        Inherits ContentControl

        Public Property DropDownContent As Object
        Public Property IsOpen As Boolean
    End Class

End Namespace
