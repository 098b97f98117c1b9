Namespace Remote.RFile
    ''' <summary>
    ''' The kind of a message sent between FileClient and FileServer.
    ''' </summary>
    Public Enum SType
        File
        SplittedFilePart
        SplittedFile
        AllocatedPort
        RequestPort
        RequestFileList
        RequestSplittedFile
        DeleteFile
        FilePathList
        Errort
        RequestFilePartID
        RequestFilePart
    End Enum
End Namespace
