' Exception for a sync not found in BufferT, with a fixed message.
Imports System.Exception

Namespace DSP

    Friend Class SyncOutOfRangeException
        Inherits Exception
        Sub New()
            MyBase.New("The sync was not in BufferT")
        End Sub
    End Class

End Namespace
