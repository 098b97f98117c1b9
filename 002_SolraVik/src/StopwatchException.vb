''' <summary>
''' Exception whose message always reports that QueryPerformanceCounter in Kernel32 returned zero.
''' </summary>
Public Class StopwatchException
    Inherits System.ApplicationException

    Public Overrides ReadOnly Property Message() As String
        Get
            Return ("Stopwatch: QueryPerformanceCounter[Kernel32] returned 0")
        End Get
    End Property
End Class
