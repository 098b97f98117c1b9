Namespace Win32Types

    ''' <summary>The kind of file dialog a FileDialogControlBase shows: the open kinds pick an existing file, the others a file to save.</summary>
    Public Enum FileDialogType
        OpenFileDlg
        OFD_OPEN
        OFD_SAVE
        Save
        DLG_SHOW_FILE_SAVE_DLG_ADVANCED
    End Enum

    ''' <summary>The view of the file list in the dialog.</summary>
    Public Enum FolderViewMode
        Defaultm
    End Enum

End Namespace
