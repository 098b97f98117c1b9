' Stand-in for Raccoom.Windows.Forms.TreeViewFolderBrowser (a folder tree with check boxes; not
' served). Written from its caller, SolraVik's ctrlFolderSelector: a TreeView over the real file
' system that loads a folder's children when it is expanded, keeps SelectedDirectories in step
' with the check marks and raises SelectedDirectoriesChanged when the user checks or unchecks one.
Imports System.Collections.Specialized
Imports System.IO

Namespace Raccoom.Windows.Forms

    ''' <summary>Kept for the caller, which does the recursive collecting itself; both modes check one folder.</summary>
    Public Enum CheckboxBehaviorMode
        SingleChecked
        RecursiveChecked
    End Enum

    ''' <summary>Which drives are listed when the root is My Computer.</summary>
    <Flags>
    Public Enum DriveTypes
        RemovableDisk = 1
        LocalDisk = 2
        NetworkDrive = 4
    End Enum

    Public Class SelectedDirectoriesChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Path As String
        Public ReadOnly Property CheckState As CheckState
        Public Sub New(path As String, checkState As CheckState)
            Me.Path = path
            Me.CheckState = checkState
        End Sub
    End Class

    ''' <summary>Lists the root folders and the sub folders of a folder.</summary>
    Public Class TreeViewFolderBrowserDataProvider
        Friend Overridable Function GetRoots(rootFolder As Environment.SpecialFolder, types As DriveTypes) As IEnumerable(Of String)
            If rootFolder <> Environment.SpecialFolder.MyComputer Then Return {Environment.GetFolderPath(rootFolder)}
            Return From d In DriveInfo.GetDrives()
                   Where (d.DriveType = DriveType.Removable AndAlso types.HasFlag(DriveTypes.RemovableDisk)) OrElse
                         (d.DriveType = DriveType.Fixed AndAlso types.HasFlag(DriveTypes.LocalDisk)) OrElse
                         (d.DriveType = DriveType.Network AndAlso types.HasFlag(DriveTypes.NetworkDrive))
                   Select d.Name
        End Function

        Friend Overridable Function GetFolders(path As String) As IEnumerable(Of String)
            Try
                Return Directory.GetDirectories(path).OrderBy(Function(p) p, StringComparer.OrdinalIgnoreCase).ToArray()
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return {}
            End Try
        End Function
    End Class

    Public Class TreeViewFolderBrowser
        Inherits TreeView

        Public Event SelectedDirectoriesChanged(sender As Object, e As SelectedDirectoriesChangedEventArgs)

        Public Property CheckboxBehaviorMode As CheckboxBehaviorMode
        Public Property DataSource As TreeViewFolderBrowserDataProvider
        Public Property RootFolder As Environment.SpecialFolder = Environment.SpecialFolder.MyComputer
        Public Property DriveTypes As DriveTypes = DriveTypes.LocalDisk
        Private _selected As New StringCollection
        Private _settingChecks As Boolean

        Public Sub New()
            CheckBoxes = True
        End Sub

        Public Property SelectedDirectories As StringCollection
            Get
                Return _selected
            End Get
            Set(value As StringCollection)
                _selected = If(value, New StringCollection)
                _settingChecks = True
                UpdateChecks(Nodes)
                _settingChecks = False
            End Set
        End Property

        ''' <summary>Rebuilds the tree from the roots, collapsed.</summary>
        Public Sub Populate()
            BeginUpdate()
            Nodes.Clear()
            For Each root In DataSource.GetRoots(RootFolder, DriveTypes)
                Nodes.Add(NewNode(root, root))
            Next
            EndUpdate()
        End Sub

        ''' <summary>Expands the tree down to the folder and selects it.</summary>
        Public Sub ShowFolder(path As String)
            Dim found As TreeNode = Nothing
            Dim level As TreeNodeCollection = Nodes
            Do
                Dim nextNode = level.Cast(Of TreeNode).FirstOrDefault(Function(n) IsSameOrBelow(path, n.Tag))
                If nextNode Is Nothing Then Exit Do
                found = nextNode
                If SamePath(path, found.Tag) Then Exit Do
                found.Expand()
                level = found.Nodes
            Loop
            If found IsNot Nothing Then
                SelectedNode = found
                found.EnsureVisible()
            End If
        End Sub

        Private Function NewNode(text As String, path As String) As TreeNode
            Dim n As New TreeNode(text) With {.Tag = path}
            n.Nodes.Add(New TreeNode()) ' placeholder until the node is expanded
            _settingChecks = True
            n.Checked = IsSelected(path)
            _settingChecks = False
            Return n
        End Function

        Protected Overrides Sub OnBeforeExpand(e As TreeViewCancelEventArgs)
            If e.Node.Nodes.Count = 1 AndAlso e.Node.Nodes(0).Tag Is Nothing Then
                e.Node.Nodes.Clear()
                For Each folder In DataSource.GetFolders(e.Node.Tag)
                    e.Node.Nodes.Add(NewNode(IO.Path.GetFileName(folder), folder))
                Next
            End If
            MyBase.OnBeforeExpand(e)
        End Sub

        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If _settingChecks OrElse e.Node.Tag Is Nothing Then Return
            Dim path As String = e.Node.Tag
            For i = _selected.Count - 1 To 0 Step -1
                If SamePath(_selected(i), path) Then _selected.RemoveAt(i)
            Next
            If e.Node.Checked Then _selected.Add(path)
            RaiseEvent SelectedDirectoriesChanged(Me, New SelectedDirectoriesChangedEventArgs(path, If(e.Node.Checked, CheckState.Checked, CheckState.Unchecked)))
        End Sub

        Private Sub UpdateChecks(level As TreeNodeCollection)
            For Each n As TreeNode In level
                If n.Tag IsNot Nothing Then n.Checked = IsSelected(n.Tag)
                UpdateChecks(n.Nodes)
            Next
        End Sub

        Private Function IsSelected(path As String) As Boolean
            Return _selected.Cast(Of String).Any(Function(s) SamePath(s, path))
        End Function

        Private Shared Function Trimmed(path As String) As String
            Dim t = path.Replace("\"c, "/"c).TrimEnd("/"c)
            Return If(t = "", "/", t)
        End Function

        Private Shared Function SamePath(a As String, b As String) As Boolean
            Return String.Equals(Trimmed(a), Trimmed(b), StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function IsSameOrBelow(path As String, folder As String) As Boolean
            Dim p = Trimmed(path), f = Trimmed(folder)
            Return SamePath(p, f) OrElse p.StartsWith(If(f.EndsWith("/"), f, f & "/"), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Namespace
