' Hosts a ctrlGPS viewer in a WindowsFormsHost inside a grid and binds it to the workfile's data
' file. DeInit tears that hosting down and drops the references.
Imports System.Windows.Forms.Integration
Imports SolraVik.GUI

Public Class GPSMDI
    Private _workfile As WorkFile

    Public Sub New(w As WorkFile)
        MyBase.New()

        ' Dit aanroep is vereist door de ontwerper.
        InitializeComponent()

        ' Voeg eventuele initialisaties toe na de aanroep InitializeComponent().
        _workfile = w
        _viewer.init(w.Datafile)
        Return
    End Sub

    Public ReadOnly Property Viewer As ctrlGPS
        Get
            Return _viewer
        End Get
    End Property

    Public Sub DeInit()
        _theGrid.Children.Clear()
        ' Reads the non-public HostContainerInternal property of WindowsFormsHost by reflection
        ' and disposes it before disposing the host itself.
        CType(GetType(WindowsFormsHost).GetProperty("HostContainerInternal", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.GetProperty).GetValue(_host, Nothing), IDisposable).Dispose()
        _host.Dispose()
        _host = Nothing
        _viewer = Nothing
    End Sub
End Class
