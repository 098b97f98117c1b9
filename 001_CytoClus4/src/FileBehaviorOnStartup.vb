''' <summary>
''' What to do, when a workspace is opened, with the data files it had open (setting fileOpenPreviousDataFiles).
''' </summary>
Public Enum FileBehaviorOnStartup
    AskUser
    LoadDataFiles
    DoNotLoadDataFiles
End Enum
