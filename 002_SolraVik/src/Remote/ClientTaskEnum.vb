Namespace Remote
    Public Enum ClientTaskEnum
        ls
        receive
        remove
        send
    End Enum
End Namespace
