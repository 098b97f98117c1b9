''' <summary>
''' Hosts a ctrlHistogram viewer inside a WPF window and tears it down again. The constructor loads
''' the layout, keeps the work file and initializes the viewer in normal histogram mode from the
''' given definition. DeInit empties the grid, then disposes the WindowsFormsHost's non-public
''' HostContainerInternal (found by reflection) and the host, and finally clears both references, so
''' Viewer is Nothing afterwards.
''' </summary>
Public Class HistMDI

    Private _workfile As WorkFile

    Public Sub New(w As WorkFile, def As SolraVik.PlotSettings.HistPlotDefinition)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _workfile = w
        _viewer.initialize(_workfile, def, ctrlHistogram.HistogramMode.Normal)
    End Sub

    Public Property Viewer As ctrlHistogram
        Get
            Return _viewer
        End Get
        Set(value As ctrlHistogram)
            _viewer = value
        End Set
    End Property

    Public Sub DeInit()
        _theGrid.Children.Clear()
        Dim hostContainer As IDisposable = CType(
                GetType(System.Windows.Forms.Integration.WindowsFormsHost).
                    GetProperty("HostContainerInternal",
                                Reflection.BindingFlags.Instance Or
                                    Reflection.BindingFlags.NonPublic Or
                                    Reflection.BindingFlags.GetProperty).
                    GetValue(_host, Nothing),
                IDisposable)
        hostContainer.Dispose()
        _host.Dispose()
        _host = Nothing
        _viewer = Nothing
    End Sub

End Class
