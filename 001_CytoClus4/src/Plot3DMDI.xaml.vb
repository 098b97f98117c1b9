''' <summary>
''' Hosts a CytoScatterPlot3D viewer in a WPF window. The constructor only loads the layout, and the
''' viewer is configured later through Plot3DMDIItem.init. DeInit empties the grid, then disposes
''' the WindowsFormsHost's non-public HostContainerInternal (found by reflection) and the host, and
''' clears both references, so Viewer returns Nothing afterwards.
''' </summary>
Public Class Plot3DMDI

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Public Property Viewer As Plot3d.CytoScatterPlot3D
        Get
            Return _viewer
        End Get
        Set(value As Plot3d.CytoScatterPlot3D)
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
