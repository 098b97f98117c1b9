' Keeps a serializable list of root data folders and expands them into one flat list of folder
' paths with exact duplicates removed. The List property seeds itself on first use with the
' standard data directory, if that directory exists, and blocks until the folder has finished
' initializing; resetToDefault rebuilds that same starting state. updateSourceFoldersAsync walks
' the roots on a pool thread and caches the result in _subfolders, which folderAlreadyContained
' then searches, so that update must have run first. reload only raises sourceFoldersChange for
' listeners.
Namespace GUI
        <Serializable()> Public Class DBFolders
            ''' <summary>
            ''' The current version: everytime we add or change somethng 
            ''' </summary>
            ''' <remarks></remarks>
            Public Shared ReadOnly CURRENT_VERSION As New SolraVik.Serializing.Serializing.VersionTrackableClass(#12/01/2016#)

            ''' <summary>
            ''' New instances start with CURRENT_VERSION, so the saved version tells readers which
            ''' layout an instance was written with.
            ''' </summary>
            Private _Version As SolraVik.Serializing.Serializing.VersionTrackableClass = CURRENT_VERSION
            Public ReadOnly Property Version As SolraVik.Serializing.Serializing.VersionTrackableClass
                Get
                    Return _Version
                End Get
            End Property


            Private _list As List(Of DBFolder)
            Public ReadOnly Property List As List(Of DBFolder)
                Get
                    ' Also covers an instance whose list field is still Nothing, so callers always
                    ' get a list, possibly empty.
                    If _list Is Nothing Then
                        _list = New List(Of DBFolder)
                        If My.Computer.FileSystem.DirectoryExists(Dirs.stdDataDirPath) = True Then
                            Dim newFolder As New DBFolder(Dirs.stdDataDirPath)
                            ' initAsync runs on a pool thread and the getter waits for it, so the
                            ' folder is added only once it is initialized.
                            Task.Run(Function() newFolder.initAsync).Wait()
                            _list.Add(newFolder)
                        End If

                    End If
                    Return _list
                End Get
            End Property

            ''' <summary>
            ''' Stays Nothing until updateSourceFoldersAsync has run.
            ''' </summary>
            Private _subfolders As List(Of String)

            Public Delegate Sub sourceFoldersChangeEventHandler()
            <NonSerialized()>
            Public Event sourceFoldersChange As sourceFoldersChangeEventHandler
            Public Sub resetToDefault()

                ' Reading List may first seed the default folder and then clear it, so the default
                ' ends up added exactly once below.
                List.Clear()
                If My.Computer.FileSystem.DirectoryExists(Dirs.stdDataDirPath) = True Then
                    Dim newFolder As New DBFolder(Dirs.stdDataDirPath)
                    Task.Run(Function() newFolder.initAsync).Wait()
                    List.Add(newFolder)
                End If
            End Sub

            Private Function removeDoubles(subfolders As List(Of String)) As List(Of String)
                ' Distinct compares strings exactly, so "C:\A" and "c:\a" both survive here.
                Return subfolders.Distinct.ToList
            End Function

            Public Sub reload()
                RaiseEvent sourceFoldersChange()
            End Sub

            Public Function folderAlreadyContained(fp As String) As Boolean
                ' A trailing separator and lowercasing on both sides make "C:\Data" match
                ' "c:\data\".
                If Not fp.EndsWith(IO.Path.DirectorySeparatorChar) Then fp = fp + IO.Path.DirectorySeparatorChar
                For Each item As String In _subfolders
                    If Not item.EndsWith(IO.Path.DirectorySeparatorChar) Then item = item + IO.Path.DirectorySeparatorChar
                    If item.ToLower = fp.ToLower Then Return True
                Next
                Return False
            End Function

            Public Async Function updateSourceFoldersAsync() As Task(Of List(Of String))
                Return Await Task.Run(Function()
                                          Dim subfolders As New List(Of String)
                                          For Each item In Me.List
                                              ' Missing or disabled roots are skipped along with
                                              ' all their subfolders.
                                              If My.Computer.FileSystem.DirectoryExists(item.FolderPath) And item.DisableFolder = False Then
                                                  Dim subfolderlist As List(Of String) = item.getSubFolders()
                                                  subfolders.AddRange(subfolderlist)
                                                  ' Each root follows its own subfolders in the
                                                  ' result.
                                                  subfolders.Add(item.FolderPath)
                                              End If
                                          Next


                                          ' The cached field and the returned list are the same
                                          ' instance.
                                          _subfolders = removeDoubles(subfolders)
                                          Return _subfolders
                                      End Function)
            End Function


        End Class
End Namespace
