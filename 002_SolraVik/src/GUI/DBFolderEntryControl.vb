' Provides a row control for one DBFolder, showing its name, subfolder count and file count, plus
' checkboxes for including subfolders and enabling the folder. init binds the folder and fills the
' row, and the checkbox handlers write edits back to that folder and raise events carrying it.
' Both handlers share a guard flag that suppresses reentrant change events.
Namespace GUI
Public Class DBFolderEntryControl
    Private WithEvents _folder As DBFolder
    Public Event DeleteFolder(folder As DBFolder)
    Dim _id As Integer

    Public Sub init(ByVal task As DBFolder, ByVal id As Integer)
        Me._folder = task
        LabelName.Text = task.FolderName
        LabelNSubFolders.Text = _folder.nSubFolders
        ' Setting Checked here raises the CheckedChanged handlers when the value differs; they
        ' write the same value back to the folder and raise the public events.
        CheckBoxIncludeSubFolders.Checked = _folder.IncludeSubFolders
        CheckBoxEnableFolder.Checked = Not _folder.DisableFolder
        LabelName.Enabled = CheckBoxEnableFolder.Checked
        LabelNSubFolders.Enabled = CheckBoxEnableFolder.Checked
        Label1.Enabled = CheckBoxEnableFolder.Checked
        CheckBoxIncludeSubFolders.Enabled = CheckBoxEnableFolder.Checked

        ' A negative count means the folder is still being counted and shows Processing...; zero
        ' or more shows the number itself.
        If _folder.nFiles < 0 Then ' doing the thing
            Label1.Text = "Processing..."
        Else
            Label1.Text = _folder.nFiles
        End If
        _id = id
    End Sub

    ''' <summary>
    ''' Replaces the name and subfolder labels with a "..." placeholder; the file-count label is
    ''' left as it is.
    ''' </summary>
    Public Sub setEnd()
        LabelName.Text = "..."
        LabelNSubFolders.Text = "..."
    End Sub

    Private Sub ButtonDelete_Click(sender As Object, e As EventArgs) Handles ButtonDelete.Click
        RaiseEvent DeleteFolder(_folder)
    End Sub

    Public Event includeSubfolderChanged(folder As DBFolder)
    ''' <summary>
    ''' Shared by both checkbox handlers: while one runs, any CheckedChanged it triggers, including
    ''' on the other checkbox, is ignored.
    ''' </summary>
    Dim disableCheckEvent As Boolean
    Private Sub CheckBoxIncludeSubFolders_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxIncludeSubFolders.CheckedChanged
        If Not disableCheckEvent Then
            disableCheckEvent = True
            ' The CheckState converts implicitly to Boolean, so Unchecked gives False and a
            ' checked box gives True.
            _folder.IncludeSubFolders = CheckBoxIncludeSubFolders.CheckState

            RaiseEvent includeSubfolderChanged(_folder)
            disableCheckEvent = False
        End If
    End Sub
    Public Event enableFolderChanged(folder As DBFolder)
    Private Sub CheckBoxEnableFolder_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxEnableFolder.CheckedChanged
        If Not disableCheckEvent Then
            disableCheckEvent = True
            LabelName.Enabled = CheckBoxEnableFolder.CheckState
            LabelNSubFolders.Enabled = CheckBoxEnableFolder.CheckState
            Label1.Enabled = CheckBoxEnableFolder.CheckState
            CheckBoxIncludeSubFolders.Enabled = CheckBoxEnableFolder.CheckState
            ' The folder stores the inverse of this checkbox, so a checked box means DisableFolder
            ' is False.
            _folder.DisableFolder = Not Convert.ToBoolean(CheckBoxEnableFolder.CheckState)

            RaiseEvent enableFolderChanged(_folder)
            disableCheckEvent = False
        End If
    End Sub
End Class
End Namespace
