' Makes an object's BackColor blink orange, then restores it. A BackgroundWorker sleeps off the
' calling thread and reports progress, and the ProgressChanged handler sets the colour.
Namespace GUI
Public Class UIFlasher

    Dim ob As Object
    Dim oricol As Color
    WithEvents bw As New System.ComponentModel.BackgroundWorker
    Sub flash(ByVal ob As Object)
        ' A request made while a flash is running is dropped, so the colour saved at the start is
        ' never overwritten mid-flash.
        If bw.IsBusy Then Exit Sub

        Me.ob = ob
        ' Late-bound access: any object with a backcolor property works, but one without it throws
        ' here, outside any Try.
        oricol = ob.backcolor
        bw.WorkerReportsProgress = True
        bw.RunWorkerAsync()

    End Sub
    Private Sub flasher() Handles bw.DoWork
        ' Four on/off cycles of 100 ms each phase, about 800 ms in total.
        For i As Integer = 0 To 3
            Try
                bw.ReportProgress(1)
                System.Threading.Thread.Sleep(100)
                bw.ReportProgress(0)
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try

        Next i
    End Sub
    Private Sub bw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bw.ProgressChanged
        Try
            ' Progress 1 means highlight and 0 means restore.
            If e.ProgressPercentage = 1 Then
                ob.backcolor = Color.Orange
            Else
                ob.backcolor = oricol
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
