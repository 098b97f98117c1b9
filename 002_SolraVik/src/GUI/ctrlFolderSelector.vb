Imports Raccoom.Windows.Forms

Namespace GUI
Public Class ctrlFolderSelector

#Region "Constructor- and initialize functions"
    ''' <summary>
    ''' Generic component initialization
    ''' </summary>
    ''' <remarks>Use sub INITIALIZE to fill the component with the data you want</remarks>
    Public Sub New()
        InitializeComponent()
        ' With SingleChecked, the RecursiveChecked branch in SelectedDirectoriesChanged is skipped
        ' unless the mode is changed afterwards.
        Me.TreeViewFolderBrowser1.CheckboxBehaviorMode = CheckboxBehaviorMode.SingleChecked
    End Sub

    ''' <summary>
    ''' Initialize the form and load the check marks for a set of preselected folders.
    ''' Currently limited to 60 preselected folders. This can take long, because the component is VERY SLOW
    ''' </summary>
    ''' <param name="checkedFolders">List of folders to be checked</param>
    Public Sub Initialize(ByRef checkedFolders As List(Of String))
        'INITIALIZE THE TREEVIEWFOLDERBROWSER
        Me.TreeViewFolderBrowser1.DataSource = New TreeViewFolderBrowserDataProvider()
        Me.TreeViewFolderBrowser1.RootFolder = Environment.SpecialFolder.MyComputer
        Me.TreeViewFolderBrowser1.DriveTypes = DriveTypes.RemovableDisk Or DriveTypes.LocalDisk Or DriveTypes.NetworkDrive
        Me.TreeViewFolderBrowser1.Populate()

        Dim selectedDirList As System.Collections.Specialized.StringCollection
        selectedDirList = New System.Collections.Specialized.StringCollection
        For Each fol As String In checkedFolders
            selectedDirList.Add(fol)
        Next
        Me.TreeViewFolderBrowser1.SelectedDirectories = selectedDirList

        ' The limit check runs after adding, so the loop stops at index 61: at most 62 folders are
        ' listed and shown, and the message reports that count.
        For i = 0 To selectedDirList.Count - 1
            _myPathList.Add(selectedDirList(i))
            ' ShowFolder expands the tree down to each folder, which is the slow step the summary
            ' warns about.
            Me.TreeViewFolderBrowser1.ShowFolder(selectedDirList(i))
            If i > 60 Then
                MsgBox("More folders are selected than we can currently show in this window. Only the first " & _myPathList.Count & " of " & selectedDirList.Count &
                       " are selected. Apolgies for the inconvenience. We are working on it")
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' restart list of paths
    ''' </summary>
    ''' <remarks></remarks>
    Private _myPathList As New List(Of String)
#End Region

#Region "External access to paths"
    'to allow recovery of vectors from outside
    Public ReadOnly Property selectedPaths As List(Of String)
        Get

            Return _myPathList
        End Get
    End Property

#End Region

#Region "Internal helper functions"
    'clear the treeview selections
    Private Sub tsbClearAll_Click(sender As Object, e As EventArgs) Handles tsbClearAll.Click
        Dim oldSelection As System.Collections.Specialized.StringCollection
        ' The old selection is kept so that, after Populate rebuilds the tree without marks, it
        ' can be expanded to the same folders again.
        oldSelection = TreeViewFolderBrowser1.SelectedDirectories
        Me.TreeViewFolderBrowser1.SelectedDirectories = New Collections.Specialized.StringCollection
        Me.TreeViewFolderBrowser1.Populate()
        For Each txt In oldSelection
            Me.TreeViewFolderBrowser1.ShowFolder(txt)
        Next
    End Sub

    ''' <summary>
    ''' If usre changes checkbox selection . Update the list
    ''' </summary>
    Private Sub TreeViewFolderBrowser1_SelectedDirectoriesChanged(ByVal sender As Object, ByVal e As SelectedDirectoriesChangedEventArgs) Handles TreeViewFolderBrowser1.SelectedDirectoriesChanged
        ' Rebuilt from scratch on every change, so removed marks drop out because nothing is
        ' carried over.
        _myPathList.Clear()

        If (TreeViewFolderBrowser1.CheckboxBehaviorMode = CheckboxBehaviorMode.RecursiveChecked) AndAlso (e.CheckState = CheckState.Checked) Then

            ' A fresh list for each event, so subfolders from an earlier recursive check are not
            ' mixed in.
            _recDirList = New List(Of IO.DirectoryInfo)
            generateRecSubDirs(New IO.DirectoryInfo(e.Path))
            For Each dir As IO.DirectoryInfo In _recDirList
                If Not _myPathList.Contains(dir.FullName) Then
                    _myPathList.Add(dir.FullName)
                End If
            Next
        End If

        For Each txt In TreeViewFolderBrowser1.SelectedDirectories
            If Not _myPathList.Contains(txt) Then
                _myPathList.Add(txt)
            End If
        Next


    End Sub

    'vector to save recursive vectors from 
    Private _recDirList As List(Of System.IO.DirectoryInfo)

    'recursively generate a list of subdirectories to make sure we capture all selected directories. This is a recursive function
    Private Sub generateRecSubDirs(dir As IO.DirectoryInfo)

        ' Every folder is added, with or without children, so the list holds the start folder and
        ' all its descendants. GetDirectories throws on folders that cannot be read, and nothing
        ' here catches it.
        If dir.GetDirectories().Length <> 0 Then
            _recDirList.Add(dir)
            Dim subdirs As IO.DirectoryInfo() = dir.GetDirectories()
            For i = 0 To subdirs.Length - 1
                generateRecSubDirs(subdirs(i))
            Next

        Else
            _recDirList.Add(dir)
        End If

    End Sub

#End Region

End Class
End Namespace
