''' <summary>
''' The WPF application: one instance per user, showing the main window.
''' </summary>
Public Class App
    Inherits System.Windows.Application

    <STAThread>
    Public Shared Sub Main()
        If DummyMicrosoft.Shell.SingleInstance(Of App).InitializeAsFirstInstance("CytoClus4") Then
            Dim application As New App()
            application.Run(New MainWindow())
            DummyMicrosoft.Shell.SingleInstance(Of App).Cleanup()
        End If
    End Sub

End Class
