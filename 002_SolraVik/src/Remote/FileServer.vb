Imports System
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolraVik.Remote.RFile
Imports SolraVik.Serializing
Imports SolraVik.Remote.RFile.SType
Namespace Remote
Public Class FileServer
    Inherits SerializerServer

    ' This file server uses splitted files. To this purpose, the serverpart
    ' keeps track of the progress of a splitted file. If the continue, then
    ' only the remaining parts have to be send. If the user changes to an other
    ' file, the old file is discarded. A new empty file will be posted.

    Private _CurrentSplittedFile As SplittedFile
    Private _CurrentFileDir As String
    Private _syncDir As String
    Dim _stdFilePath As String

    Private maxSize As Integer = 1056405

    Private _fileBack As SplittedFile

    Sub New(port As Short, syncDir As String)
        MyBase.New(port)
        _syncDir = syncDir

        ' Init load the file of the temp dir if it exists
        _stdFilePath = My.Computer.FileSystem.SpecialDirectories.Temp & "\tmpSplitFile" & port & ".dat"
        If My.Computer.FileSystem.FileExists(_stdFilePath) Then
            Try
                _CurrentSplittedFile = CType(Serializing.Serializing.loadFromFile(_stdFilePath), SplittedFile)
            Catch ex As Exception
                ' Error while loading. Remove it
                My.Computer.FileSystem.DeleteFile(_stdFilePath)
            End Try
        End If


    End Sub

    Private Function IsInsideSyncDir(filePath As String) As Boolean
        Try
            Dim baseDir As String = Path.GetFullPath(_syncDir & "\")
            If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                baseDir &= Path.DirectorySeparatorChar
            End If
            Return Path.GetFullPath(filePath).StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub ResetSplittedFile()
        If My.Computer.FileSystem.FileExists(_stdFilePath) Then
            My.Computer.FileSystem.DeleteFile(_stdFilePath)
        End If

        If Not Equals(Nothing, _CurrentSplittedFile) Then
            Dim filePath As String = _syncDir & "\" & _CurrentSplittedFile.Instrument & "\" & Path.GetFileName(_CurrentSplittedFile.Filename)
            ' The file has not be written to disk yet. As a .tmp file. Delete this
            If IsInsideSyncDir(filePath & ".tmp") AndAlso My.Computer.FileSystem.FileExists(filePath & ".tmp") Then
                My.Computer.FileSystem.DeleteFile(filePath & ".tmp")
            End If

            _CurrentSplittedFile = Nothing
        End If
    End Sub

    Public Overrides Sub handlePackage(tmp As SerializedObjectForTCP)
        If tmp.Type = SType.RequestFileList Then
            Dim serverMsg As RequestFileList = tmp
            If Object.Equals(Nothing, _CurrentSplittedFile) Then
                ResetSplittedFile()
            Else
                If _CurrentSplittedFile.RelativeDir <> serverMsg.OriginalDir Then
                    ResetSplittedFile()
                End If
            End If


            If Not IsInsideSyncDir(_syncDir & "\" & serverMsg.FileListName & "\") Then
                raiseNewTerminalTextMessage(Port & ": Error: invalid filelist requested", True, System.Drawing.Color.Red)
                Send(New Errort("Invalid filelist"))
                Return
            End If
            _CurrentFileDir = _syncDir & "\" & serverMsg.FileListName
            raiseNewTerminalTextMessage(Port & ": Sending filelist " & serverMsg.FileListName, True, System.Drawing.Color.LimeGreen)
            If Not My.Computer.FileSystem.DirectoryExists(_CurrentFileDir) Then
                My.Computer.FileSystem.CreateDirectory(_CurrentFileDir)
            End If

            Send(New FileList(_CurrentFileDir, serverMsg.Extension))
        ElseIf tmp.Type = SType.RequestFilePart Then
            Dim serverMsg As RequestFilePart = tmp
            If Object.Equals(Nothing, _fileBack.Parts) Then
                Dim tosend As New Errort("Parts don't exist")
                raiseNewTerminalTextMessage(Port & ": Error: parts don' t exist: ", True, System.Drawing.Color.Red)
                Send(tosend)
                Return
            End If

            Dim part As SplittedFilePart = _fileBack.Parts(serverMsg.PartID)
            part.read()
            Send(part)

        ElseIf tmp.Type = SType.RequestSplittedFile Then
            Dim serverMsg As RequestSplittedFile = tmp
            If Not IsInsideSyncDir(_syncDir & "\" & serverMsg.Instrument & "\" & serverMsg.FileListName) Then
                raiseNewTerminalTextMessage(Port & ": Error: invalid file requested", True, System.Drawing.Color.Red)
                Send(New Errort("Invalid file"))
                Return
            End If
            _fileBack = New SplittedFile(serverMsg.FileListName, _syncDir & "\" & serverMsg.Instrument & "\", maxSize, serverMsg.Instrument)
            raiseNewTerminalTextMessage(Port & ": File requested: " & _fileBack.Filename, True, System.Drawing.Color.LimeGreen)
            Send(_fileBack)

        ElseIf tmp.Type = SType.DeleteFile Then
            Dim delf As DeleteFile = tmp

            Dim filePath As String = _syncDir & "\" & delf.Instrument & "\" & delf.FileListName

            If Not IsInsideSyncDir(filePath) Then
                raiseNewTerminalTextMessage(Port & ": Error: invalid file path: " & filePath, True, System.Drawing.Color.Red)
                Return
            End If

            If My.Computer.FileSystem.FileExists(filePath) Then
                My.Computer.FileSystem.DeleteFile(filePath)
            End If

            raiseNewTerminalTextMessage(Port & ": File deleted: " & filePath, True, System.Drawing.Color.LimeGreen)

        ElseIf tmp.Type = SType.File Then
            Dim rf As RFile.File = tmp

            Dim filePath As String = _syncDir & "\" & rf.Instrument & "\" & Path.GetFileName(rf.Filename)
            raiseNewTerminalTextMessage(Port & ": Received file: " & rf.Filename, True, System.Drawing.Color.LimeGreen)

            If Not IsInsideSyncDir(filePath) Then
                raiseNewTerminalTextMessage(Port & ": Error: invalid file path: " & filePath, True, System.Drawing.Color.Red)
            ElseIf My.Computer.FileSystem.FileExists(filePath) Then
                Beep()
            Else
                If Not My.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(filePath)) Then
                    My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(filePath))
                End If
                My.Computer.FileSystem.WriteAllBytes(filePath, rf.Data, False)
            End If

        ElseIf tmp.Type = SType.RequestFilePartID Then
            Dim id As RequestFilePartID = tmp

            Dim found As Boolean = False

            For i As Integer = 0 To _CurrentSplittedFile.NumberOfParts - 1
                If (Object.Equals(_CurrentSplittedFile.Parts(i).Data, Nothing) And Not _CurrentSplittedFile.Parts(i).WrittenToFile) Then
                    raiseNewTerminalTextMessage(Port & ": Requesting filepart: " & i & " / " & _CurrentSplittedFile.NumberOfParts & " of file: " & _CurrentSplittedFile.Filename, True, System.Drawing.Color.LimeGreen)
                    Send(New RFile.RequestFilePartID(i, Path.GetFileName(_CurrentSplittedFile.Filename)))
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                raiseNewTerminalTextMessage(Port & ": All fileparts of file: " & _CurrentSplittedFile.Filename & " are received!", True, System.Drawing.Color.LimeGreen)
                Send(New RFile.RequestFilePartID(True, Path.GetFileName(_CurrentSplittedFile.Filename)))

                ' Remove the splitted tmp file
                Dim filePath As String = _syncDir & "\" & _CurrentSplittedFile.Instrument & "\" & Path.GetFileName(_CurrentSplittedFile.Filename) & ".tmp"
                If IsInsideSyncDir(filePath.Substring(0, filePath.Length - 4)) Then
                    If My.Computer.FileSystem.FileExists(filePath.Substring(0, filePath.Length - 4)) Then
                        My.Computer.FileSystem.DeleteFile(filePath.Substring(0, filePath.Length - 4))
                    End If
                    My.Computer.FileSystem.RenameFile(filePath, Path.GetFileName(_CurrentSplittedFile.Filename))
                End If

                _CurrentSplittedFile = Nothing
                My.Computer.FileSystem.DeleteFile(_stdFilePath)
            End If
        ElseIf tmp.Type = SType.SplittedFile Then
            Dim sp As SplittedFile = tmp

            If Not Object.Equals(Nothing, _CurrentSplittedFile) Then
                If Path.GetFileName(_CurrentSplittedFile.Filename) = Path.GetFileName(sp.Filename) And _CurrentSplittedFile.Instrument = sp.Instrument Then
                    ' Same file check
                    sp = _CurrentSplittedFile
                    raiseNewTerminalTextMessage(Port & "Continuing splitted file: " & _CurrentSplittedFile.Filename, True, System.Drawing.Color.LimeGreen)
                Else
                    raiseNewTerminalTextMessage(Port & ": Discontinued previous splitted file. New splitted file: " & _CurrentSplittedFile.Filename, True, System.Drawing.Color.LimeGreen)
                    ResetSplittedFile()
                    _CurrentSplittedFile = sp
                End If
            Else
                _CurrentSplittedFile = sp
                raiseNewTerminalTextMessage(Port & ": New splitted file: " & _CurrentSplittedFile.Filename, True, System.Drawing.Color.LimeGreen)
            End If
        ElseIf tmp.Type = SType.SplittedFilePart Then
            Dim part As SplittedFilePart = tmp

            If Not IsInsideSyncDir(_syncDir & "\" & part.Instrument & "\" & Path.GetFileName(part.Filename) & ".tmp") Then
                raiseNewTerminalTextMessage(Port & ": Error: invalid file path for filepart: " & part.Filename, True, System.Drawing.Color.Red)
                Return
            End If

            ' Insert the part into the current splitted file
            _CurrentSplittedFile.Parts(part.Part) = part
            raiseNewTerminalTextMessage(Port & ": Received filepart: " & part.Part & " of file: " & _CurrentSplittedFile.Filename, True, Drawing.Color.LimeGreen)
            ' Dingen mee doen
            Dim filePath As String = _syncDir & "\" & part.Instrument & "\" & Path.GetFileName(part.Filename) & ".tmp"
            part.WriteAndForget(filePath)

            Serializing.Serializing.SaveToFile(_stdFilePath, _CurrentSplittedFile)

        End If

    End Sub

End Class
End Namespace
