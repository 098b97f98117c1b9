Imports SolraVik.Data.Analysis

Namespace PlotSettings

    ''' <summary>
    ''' Contains the settings for the PlotDefinition object which define the axis and title of the plot on which the dotplot or contour is drawn.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Class DotPlotDefinition

        'The name of the plot
        Private _name As String
        'The X-Axis of the plot
        Private _xAxis As Axis
        'The Y-Axis of the plot
        Private _yAxis As Axis

        ''' <summary>
        ''' Constructor for a new plot.
        ''' </summary>
        ''' <param name="name">The name of the plot</param>
        ''' <param name="xAxis">The x-axis of the plot</param>
        ''' <param name="yAxis">The y-axis of the plot</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal name As String, ByVal xAxis As Axis, ByVal yAxis As Axis)
            _name = name
            _xAxis = xAxis
            _yAxis = yAxis
        End Sub

        ''' <summary>
        ''' The name is built from the axis names, e.g. axes named "FWS" and "SWS" give "FWS - SWS".
        ''' Both axes must be set, because their Name is read here.
        ''' </summary>
        Public Sub New(ByVal xAxis As Axis, ByVal yAxis As Axis)
            _xAxis = xAxis
            _yAxis = yAxis
            _name = $"{xAxis.Name} - {yAxis.Name}"
        End Sub

        Public Property Name As String
            Set(value As String)
                _name = value
            End Set
            Get
                Return _name
            End Get
        End Property

        ReadOnly Property xAxis As Axis
            Get
                Return _xAxis
            End Get
        End Property

        ReadOnly Property yAxis As Axis
            Get
                Return _yAxis
            End Get
        End Property

        ''' <summary>
        ''' The settings come from the x-axis only, so a definition without an x-axis throws here.
        ''' </summary>
        ReadOnly Property CytoSettings As Solravik.CytoSettings.SolraVikSetting
            Get
                Return _xAxis.CytoSettings
            End Get
        End Property


        ''' <summary>
        ''' Returning the name makes lists and combo boxes show the plot by its name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return _name
        End Function
    End Class

    ''' <summary>
    ''' Settings for a dotplot from the realtime window. Derives from the Dotplot class which contains the x and y axis, the name and settings used by the dotplot/2D histogram from the analysis code.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Class DotPlot3DDefinition
        Inherits DotPlotDefinition

        ''' <summary>
        ''' The value is whatever the caller passes in. Nothing here checks that it is unique.
        ''' </summary>
        ReadOnly Property GUID As Integer 'Unique identifier used for sorting and viewing data
            Get
                Return _GUID
            End Get
        End Property

        Private _GUID As Integer
        Private _zAxis As Axis

        Sub New(ByVal name As String, ByVal xAxis As Axis, ByVal yAxis As Axis, ByVal zAxis As Axis, ByVal guid As Integer)
            MyBase.New(name, xAxis, yAxis)
            _GUID = guid
            _zAxis = zAxis
        End Sub

        Sub New(ByVal xAxis As Axis, ByVal yAxis As Axis, ByVal zAxis As Axis, ByVal guid As Integer)
            MyBase.New($"{xAxis.Name} - {yAxis.Name} - {zAxis}", xAxis, yAxis)
            _GUID = guid
            _zAxis = zAxis
        End Sub

        ReadOnly Property zAxis As Axis
            Get
                Return _zAxis
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Two definitions are equal when their names match, whatever their axes, so a set or
    ''' dictionary using this comparer holds at most one plot per name.
    ''' </summary>
    Public Class DotplotDefComparer
        Implements IEqualityComparer(Of Solravik.PlotSettings.DotPlotDefinition)

        Public Overloads Function Equals(ByVal def1 As DotPlotDefinition, ByVal def2 As DotPlotDefinition) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of DotPlotDefinition).Equals
            ' The same reference, including both being Nothing, counts as equal.
            If def1 Is def2 Then
                Return True
            End If

            If def1 Is Nothing OrElse def2 Is Nothing Then
                Return False
            End If

            Return def1.Name = def2.Name
        End Function

        Public Overloads Function GetHashCode(ByVal obj As DotPlotDefinition) As Integer Implements System.Collections.Generic.IEqualityComparer(Of DotPlotDefinition).GetHashCode
            If obj Is Nothing Then
                Return 0
            End If

            ' The hash is taken from Name to match Equals. A definition whose Name is Nothing
            ' throws here.
            Return obj.Name.GetHashCode
        End Function
    End Class

    <Serializable>
    Public Class CollectionOfProfilesDefinition
        Sub New(ByVal id As Integer)
            _ID = id
        End Sub

        ''' <summary>
        ''' Only the ID is copied. It is a plain value, so the copy shares nothing with the source.
        ''' </summary>
        Sub New(ByVal other As CollectionOfProfilesDefinition)
            _ID = other.ID
        End Sub

        ''' <summary>
        ''' ID of the phytoplankton to be examined.
        ''' </summary>
        ReadOnly Property ID As Integer
            Get
                Return _ID
            End Get
        End Property
        Private _ID As Integer

    End Class

    ''' <summary>
    ''' Settings for a dotplot which is updated during data acquisition (scatter plot).
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable>
    Public Class ScatterPlotSettings

        ''' <summary>
        ''' The axis of the dotplot are automatically scaled 
        ''' </summary>
        ''' <remarks></remarks>
        Property AutoScale As Boolean = True

        ''' <summary>
        ''' Delay between drawing an update of the scatterplot.
        ''' </summary>
        ''' <remarks></remarks>
        Property RefreshRate As Integer = 300

        ''' <summary>
        ''' Amount of particles which are drawn on the plot.
        ''' </summary>
        ''' <remarks></remarks>
        Property ParticleBuffer As Integer = 1000


        ''' <summary>
        ''' Size of the dots which are drawn on the plot
        ''' </summary>
        ''' <remarks></remarks>
        Private _dotSize As Integer = 3
        Property DotSize As Integer
            Get
                Return _dotSize
            End Get
            Set(value As Integer)
                _dotSize = value
            End Set
        End Property
    End Class
End Namespace
