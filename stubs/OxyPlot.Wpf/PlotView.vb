' Stands in for OxyPlot.Wpf's PlotView: the WPF control that shows a PlotModel (Model may be bound)
' and zooms all its axes.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup

<Assembly: XmlnsDefinition("http://oxyplot.org/wpf", "OxyPlot.Wpf")>

Namespace OxyPlot.Wpf

    Public Class PlotView
        Inherits Control

        Public Shared ReadOnly ModelProperty As DependencyProperty =
            DependencyProperty.Register("Model", GetType(PlotModel), GetType(PlotView))

        Public Property Model As PlotModel
            Get
                Return CType(GetValue(ModelProperty), PlotModel)
            End Get
            Set(value As PlotModel)
                SetValue(ModelProperty, value)
            End Set
        End Property

        ''' <summary>Zooms every axis of the model about its centre by factor (1 keeps the range).</summary>
        Public Sub ZoomAllAxes(factor As Double)
            If Model Is Nothing Then Return
            For Each axis In Model.Axes
                axis.ZoomAtCenter(factor)
            Next
            Model.InvalidatePlot(False)
        End Sub
    End Class

End Namespace
