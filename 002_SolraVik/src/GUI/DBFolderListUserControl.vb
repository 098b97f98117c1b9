' Shows a DBFolders collection as a vertical list of DBFolderEntryControl rows in
' TableLayoutPanelList, and redraws that whole list after every change. initAsync must run first,
' because it sets the collection that every other method reads. Adding, clearing, deleting and
' toggling folders all follow one path: change the collection, await a folder scan or
' updateSourceFoldersAsync where needed, set Changed, then call loadUI. Scan problems come back as
' message strings and are shown together in one error dialog.
Imports SolraVik.Data
Imports log4net

Namespace GUI

Public Class DBFolderListUserControl

    Private _folders As DBFolders
    ''' <summary>
    ''' Set to True by every editing path and never reset here; callers read it through Changed.
    ''' </summary>
    Private _Changed As Boolean

    ''' <summary>
    ''' Kept in step with the rows, so entry i shows folders.List(i) in panel row i.
    ''' </summary>
    Private _folderEntries As List(Of DBFolderEntryControl) = New Generic.List(Of DBFolderEntryControl)
    Private ReadOnly _log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public ReadOnly Property folders As DBFolders
        Get
            Return _folders
        End Get
    End Property

    Public ReadOnly Property Changed As Boolean
        Get
            Return _Changed
        End Get
    End Property

    Private Sub loadUI()

        Dim i As Integer

        ' Disposing a child removes it from the panel's Controls, so the count shrinks; Exit For
        ' restarts the scan from index 0, because the indexes shift after each removal.
        While Me.TableLayoutPanelList.Controls.Count > 0
            For i = 0 To Me.TableLayoutPanelList.Controls.Count - 1
                If Not (Me.TableLayoutPanelList.Controls(i).Disposing) Then
                    Me.TableLayoutPanelList.Controls(i).Dispose()
                    Exit For
                End If
            Next
        End While
        Me.TableLayoutPanelList.Controls.Clear()
        Me.TableLayoutPanelList.GrowStyle = TableLayoutPanelGrowStyle.AddRows
        Me._folderEntries.Clear()

        'Clear first
        Me.TableLayoutPanelList.RowStyles.Clear()
        Me.TableLayoutPanelList.RowCount = 0
        If Me._folders.List.Count > 0 Then
            Dim nItems As Integer = Me._folders.List.Count
            ' Example: 3 folders give RowCount 2 and three 28 px row styles, with entries in rows
            ' 0 to 2 and the filler label in row 3, which gets no fixed row style.
            Me.TableLayoutPanelList.RowCount = nItems - 1 ' '- 1 because we add a final empty label, which must be located in the last empty slot, to take all remaining space
            For i = 0 To nItems - 1
                'Warning CONTROL LIMIT
                Dim rowStyle As New RowStyle
                rowStyle.SizeType = SizeType.Absolute
                ' Rows are 2 px taller than the 26 px entry controls.
                rowStyle.Height = 28.0F
                Me.TableLayoutPanelList.RowStyles.Add(rowStyle)
            Next
            For i = 0 To nItems - 1
                'WARNING: Do not forget to CALL DISPOSE
                Dim folderControl As New DBFolderEntryControl
                folderControl.AutoSize = False
                folderControl.Height = 26
                'Warning CONTROL LIMIT
                Me.TableLayoutPanelList.Controls.Add(folderControl, 0, i)
                Me._folderEntries.Add(folderControl)
                Me._folderEntries(i).Dock = DockStyle.Fill
                ' The entry gets its DBFolder and its row index.
                folderControl.init(Me._folders.List(i), i)
                ' All three events come back to this control, which changes the collection and
                ' then redraws the list.
                AddHandler folderControl.DeleteFolder, AddressOf Me.DeleteFolderHandler
                AddHandler folderControl.includeSubfolderChanged, AddressOf Me.includeSubHandler
                AddHandler folderControl.enableFolderChanged, AddressOf Me.enableFolderHandler

            Next
            Dim empty As New Label
            empty.AutoSize = False
            empty.Height = 26
            empty.BackColor = Color.White
            Me.TableLayoutPanelList.Controls.Add(empty, 0, nItems)
        Else
            ' With no folders, a single centred message label fills row 0 in place of the list.
            Dim empty As New Label
            empty.Text = "Currently there are no folders selected"
            empty.Dock = DockStyle.Fill
            empty.TextAlign = ContentAlignment.MiddleCenter
            empty.BackColor = Control.DefaultBackColor
            Me.TableLayoutPanelList.Controls.Add(empty, 0, 0) ' Add empty label to positionnn correctly
        End If
    End Sub

    ''' <summary>
    ''' Changing a folder's enabled state only marks the list changed and redraws it; no rescan or
    ''' source update runs.
    ''' </summary>
    Private Sub enableFolderHandler(ByVal folder As DBFolder)
        Me._Changed = True
        Me.loadUI()
    End Sub

    ''' <summary>
    ''' As an Async Sub it can't be awaited. It scans folders one after another and gathers every
    ''' message before showing a single dialog.
    ''' </summary>
    Public Async Sub initAsync(ByVal folders As DBFolders)
        Me._folders = folders
        Dim msgs As New List(Of String)
        For Each f In Me._folders.List
            msgs.AddRange(Await f.initAsync())

        Next
        If msgs.Count > 0 Then
            MessageBox.Show($"Not all folders could be added:{vbCrLf}{String.Join(vbCrLf, msgs)}", "Error scanning folders", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        Me.loadUI()
    End Sub

    ''' <summary>
    ''' Returns False for a duplicate or nested folder, or on any exception. The row is drawn before
    ''' the scan so it shows at once, and it is drawn again after the scan.
    ''' </summary>
    Public Async Function addFolderAsync(ByVal f As String) As Task(Of Boolean) ' Return true if folder was ok
        If Me.folders.folderAlreadyContained(f) Then
            MsgBox("The selected folder was already added, or it may be a subfolder of an exsisting folder.")
            Return False
        End If

        Dim newFolder As DBFolder = Nothing
        Try
            'WARNING: Do not forget to CALL DISPOSE
            newFolder = New DBFolder(f)
            Me._folders.List.Add(newFolder)
            Me.loadUI()
            Me._Changed = True

            Dim msgs = Await newFolder.initAsync()
            If msgs.Count > 0 Then
                MessageBox.Show($"Not all folders could be added:{vbCrLf}{String.Join(vbCrLf, msgs)}", "Error scanning folders", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Await Me.folders.updateSourceFoldersAsync()

            Me.loadUI()
            Return True
        Catch ex As Exception
            Dim errMsg As String = $"Adding folder: '{f}'"
            Me._log.Error(errMsg, ex)
            MessageBox.Show(ex.Message, errMsg, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Removing the half-added folder puts the collection back as it was before the call,
            ' but Changed is still set.
            If Not newFolder Is Nothing Then Me._folders.List.Remove(newFolder)
            Me._Changed = True
            Me.loadUI()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets the collection to its defaults and refreshes the source folders before redrawing.
    ''' </summary>
    Public Async Sub clearFoldersAsync()
        Me._folders.resetToDefault()
        Await Me._folders.updateSourceFoldersAsync()
        Me._Changed = True
        Me.loadUI()
    End Sub

    Private Async Sub DeleteFolderHandler(ByVal folder As DBFolder)
        Me._folders.List.Remove(folder)
        Await Me._folders.updateSourceFoldersAsync()
        Me._Changed = True
        Me.loadUI()
    End Sub

    ''' <summary>
    ''' Only the toggled folder is rescanned, and then the collection's source folders are
    ''' refreshed.
    ''' </summary>
    Private Async Sub includeSubHandler(ByVal folder As DBFolder)
        Dim msgs = Await folder.initAsync()
        If msgs.Count > 0 Then
            MessageBox.Show($"Not all folders could be added:{vbCrLf}{String.Join(vbCrLf, msgs)}", "Error scanning folders", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Await Me._folders.updateSourceFoldersAsync()
        Me._Changed = True
        Me.loadUI()
    End Sub

End Class
End Namespace
