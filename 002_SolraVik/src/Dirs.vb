''' <summary>
''' Holds the standard folder and file locations, all built by plain string concatenation under the
''' user's Documents folder when the module is first used, without checking or creating anything on
''' disk. Most folder paths end in a backslash so a file name can be appended directly; the
''' set-lists path does not, and the schedule entry is a full file path. The fields are public and
''' writable, so any code can repoint them.
''' </summary>
Public Module Dirs
    Public stdIIFDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Image In Flow\"
    Public stdDataDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Datafiles\"
    Public stdDataCloudDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Datafiles\Cloud\"
    Public stdSettingsDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Settings\"
    Public stdSetListsDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Settings\SetLists"
    Public stdScheduleDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Schedules\"
    Public stdScheduleFilePath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Schedules\default.sch"
    Public stdLoggingFilePath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Logs\"
    Public stdWorkspaceDirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments + "\My SolraVik\Workspaces\"
End Module
