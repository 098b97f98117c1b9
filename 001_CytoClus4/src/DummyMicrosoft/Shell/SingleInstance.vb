Namespace DummyMicrosoft.Shell

    ''' <summary>
    ''' Window messages named by NativeMethods.MessageHandler.
    ''' </summary>
    Friend Enum WM
        NULL = &H0
    End Enum

    ''' <summary>
    ''' Keeps the application to one instance per user: the first instance holds a named mutex until Cleanup.
    ''' </summary>
    Public NotInheritable Class SingleInstance(Of TApplication As System.Windows.Application)

        Private Shared _singleInstanceMutex As Threading.Mutex

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when no other instance of the application runs for this user.
        ''' </summary>
        Public Shared Function InitializeAsFirstInstance(ByVal uniqueName As String) As Boolean
            Dim firstInstance As Boolean
            _singleInstanceMutex = New Threading.Mutex(True, uniqueName & Environment.UserName, firstInstance)
            Return firstInstance
        End Function

        Public Shared Sub Cleanup()
            If _singleInstanceMutex IsNot Nothing Then
                _singleInstanceMutex.Close()
                _singleInstanceMutex = Nothing
            End If
        End Sub

    End Class

End Namespace
