''' <summary>
''' Simple RAII (scope based resource management) guard class. Call a specified cleanup
''' code block on Dispose. Use like so:
''' Using x = New RAIIGuard(Function() 1, Function() 2)
'''    'code while the guard is active
''' End Using
''' </summary>
Public NotInheritable Class RAIIGuard
    Implements IDisposable

    Private _cleanup As Action
    Sub New(ByVal init As Action, ByVal cleanup As Action)
        ' cleanup is stored before init runs. If init throws, no guard is returned and cleanup
        ' never runs.
        _cleanup = cleanup
        If Not init Is Nothing Then init()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Each Dispose call runs cleanup again.
        If Not _cleanup Is Nothing Then _cleanup()
    End Sub
End Class
