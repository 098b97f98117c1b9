Imports System.Windows.Forms

''' <summary>
''' Hosts a ctrlDotPlotViewPort plus two limit editors. The XAML starts the limit editors collapsed.
''' </summary>
Public Class DotMDI
    ''' <summary>
    ''' Points to the Central Workfile object
    ''' </summary>
    Dim _workfile As WorkFile
#Region " constructors"
    ''' <summary>
    ''' Creates a new empty mdi window
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Creates a new mdi window containing a viewport
    ''' </summary>
    ''' <param name="dotplotViewport">User control that holds the usefull data and functions for drawing</param>
    ''' <remarks>In this format the workfileReference is fetched from the ctrlDotplotViewport</remarks>
    Public Sub New(ByVal dotplotViewport As ctrlDotPlotViewPort)
        MyBase.New()
        Me.InitializeComponent()
        ' Only the axes and workfile are taken from the given viewport. The window still draws on
        ' its own _viewer instance.
        initialize(dotplotViewport.xAxis, dotplotViewport.yAxis, dotplotViewport.Worksfile)
    End Sub

    ''' <summary>
    ''' Creates a new mdi window containing a document
    ''' </summary>
    ''' <param name="definition">Form fields for the definition of the plot</param>
    ''' <param name="w">used to add links (remove is automatic)</param>
    ''' <remarks>It creates its own usercontrol to draw on</remarks>
    Public Sub New(ByVal definition As SolraVik.PlotSettings.DotPlotDefinition, ByVal w As WorkFile)
        MyBase.New()
        Me.InitializeComponent()
        initialize(definition.xAxis, definition.yAxis, w)
    End Sub
#End Region

    ''' <summary>
    ''' Nothing in this class collapses the host again.
    ''' </summary>
    Public Sub ShowImageFocusLimits()
        _imageFocusLimitsHost.Visibility = Windows.Visibility.Visible
    End Sub

    Public Sub ShowAlignLimits()
        _alignLimitsHost.Visibility = Windows.Visibility.Visible
    End Sub

#Region "init and de-init"
    ''' <summary>
    ''' Initializes the dot plot
    ''' </summary>
    ''' <param name="xAxis">x-axis with fixed bin size</param>
    ''' <param name="yAxis">y-axis with fixed bin size</param>
    Protected Sub initialize(ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis, ByVal w As WorkFile)
        _workfile = w
        _viewer.init(xAxis, yAxis, w)
    End Sub

    ''' <summary>
    ''' Removes data reference and links to internal things
    ''' </summary>
    Public Sub DeInit()
        ' The children are removed from the grid first, then the host's internal container is
        ' disposed through the non-public HostContainerInternal property, then the host itself. If
        ' that property is not found, GetProperty returns Nothing and this line throws.
        _theGrid.Children.Clear()
        CType(GetType(System.Windows.Forms.Integration.WindowsFormsHost).GetProperty("HostContainerInternal", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.GetProperty).GetValue(_host, Nothing), IDisposable).Dispose()
        _host.Dispose()
        _host = Nothing
        ' After this, Viewer returns Nothing.
        _viewer = Nothing
    End Sub
#End Region

#Region "make graph"
    ''' <summary>
    ''' Puts the document on the stage
    ''' </summary>
    Private Sub placeGraph(ByVal xAxis As SolraVik.Data.Analysis.Axis, ByVal yAxis As SolraVik.Data.Analysis.Axis)
        _viewer.init(xAxis, yAxis, _workfile)
    End Sub
#End Region
    Public Property Viewer As ctrlDotPlotViewPort
        Get
            Return _viewer
        End Get
        Set(value As ctrlDotPlotViewPort)
            _viewer = value
        End Set
    End Property

End Class
