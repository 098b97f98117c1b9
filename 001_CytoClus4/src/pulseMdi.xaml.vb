''' <summary>
''' Hosts a ctrlPartViewPort bound to the workfile passed in the constructor.
''' </summary>
Public Class PulseMDI
    ''' <summary>
    ''' Creates a new mdi window containing a document
    ''' </summary>
    ''' <remarks>It creates its own usercontrol to draw on</remarks>
    Public Sub New(ByVal wf As WorkFile)
        MyBase.New()
        InitializeComponent()
        _viewer.init(wf)
    End Sub

#Region "init and de-init"
    ''' <summary>
    ''' Removes data reference and links to internal things
    ''' </summary>
    Public Sub DeInit()
        _theGrid.Children.Clear()
        CType(GetType(System.Windows.Forms.Integration.WindowsFormsHost).GetProperty("HostContainerInternal", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.GetProperty).GetValue(_host, Nothing), IDisposable).Dispose()
        _host.Dispose()
        ' Must run before _viewer is set to Nothing, while the reference is still available.
        _viewer.ResetWorkfileReference()
        _host = Nothing
        _viewer = Nothing
    End Sub
#End Region
    Public Property Viewer As ctrlPartViewPort
        Get
            Return _viewer
        End Get
        Set(value As ctrlPartViewPort)
            _viewer = value
        End Set
    End Property

End Class
