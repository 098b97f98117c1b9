''' <summary>
''' What dlgLongJob does when its work ends: close by itself, or wait for the user to press Done.
''' </summary>
Public Enum WhenFinished
    AutoClose
    WaitForOk
End Enum

''' <summary>
''' Whether dlgLongJob's Cancel button may be used.
''' </summary>
Public Enum Cancel
    Allowed
    NotAllowed
End Enum

''' <summary>
''' Whether dlgLongJob shows the log of progress messages.
''' </summary>
Public Enum LogAction
    ShowLog
    HideLog
End Enum
