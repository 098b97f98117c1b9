''' <summary>
''' Making sure to use the waitcursor one has to use a 'using' 
''' </summary>
Public Class ShowWaitCursor
    Implements IDisposable
    Private disposedValue As Boolean
    Private _previousCursor As Cursor

    Sub New()
        ' Saved first so Dispose restores whatever cursor was showing, which keeps nested uses
        ' correct.
        _previousCursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub Dispose(disposing As Boolean)
        ' Later Dispose calls do nothing.
        If Not disposedValue Then
            Cursor.Current = _previousCursor
        End If
        disposedValue = True
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
