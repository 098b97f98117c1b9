Namespace GUI
Public Class UIFlasher

    Dim ob As Object
    Dim oricol As Color
    WithEvents bw As New System.ComponentModel.BackgroundWorker
    Sub flash(ByVal ob As Object)
        ' A call made while a flash is still running is ignored.
        If bw.IsBusy Then Exit Sub

        Me.ob = ob
        oricol = ob.backcolor
        bw.RunWorkerAsync()

    End Sub
    Private Sub flasher() Handles bw.DoWork
        ' Four cycles of 100 ms orange and 100 ms original colour take about 800 ms. An error on
        ' one pass does not stop the rest.
        For i As Integer = 0 To 3
            Try
                ob.backcolor = Color.Orange
                System.Threading.Thread.Sleep(100)
                ob.backcolor = oricol
                System.Threading.Thread.Sleep(100)
            Catch ex As Exception

            End Try

        Next i
    End Sub
End Class
End Namespace
