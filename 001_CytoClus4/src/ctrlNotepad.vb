Imports SolraVik
Imports SolraVik.Serializing

''' <summary>
''' Show a notepad for each file that reads/saves to the comment or the run information
''' </summary>
Public Class ctrlNotepad
    Private _textChanged As Boolean
    Private _datafile As Data.DataFileWrapper
    Private _filename As String
    Private _disableEvents As Boolean
    Private _datafileModified As Boolean
    Private _datafileChanges As New fileChanges()
    Private _commentPrefix As String = ""

    ''' <summary>
    ''' Events stay disabled while the box is filled, so loading text does not count as an edit or
    ''' enable Save. The comment and remarks are shown together, but saving writes the box, less
    ''' the leading comment, into UserRemarks.
    ''' </summary>
    Public Sub Initialize(ByRef datafile As Data.DataFileWrapper, ByVal filename As String)
        _disableEvents = True

        _datafile = datafile
        _filename = filename
        Dim sb As New System.Text.StringBuilder
        ' Each non-empty part ends with a line break, so two parts show on separate lines.
        If datafile.ReductionInfo.TextComment <> "" Then
            sb.AppendLine(datafile.ReductionInfo.TextComment)
        End If
        RichTextBox.Text = sb.ToString
        _commentPrefix = RichTextBox.Text
        If datafile.MeasurementSettings.UserRemarks <> "" Then
            sb.AppendLine(datafile.MeasurementSettings.UserRemarks)
        End If
        RichTextBox.Text = sb.ToString
        cmdSave.Enabled = False
        _datafileModified = False


        _disableEvents = False
    End Sub

    ''' <summary>
    ''' Saving reads _datafile, so Initialize must run again before the next save.
    ''' </summary>
    Public Sub ResetDatafileReference()
        _datafile = Nothing
    End Sub

    Private Sub RichTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox.TextChanged
        If _disableEvents = False Then
            _textChanged = True
            cmdSave.Enabled = True
            ' Every keystroke records a NotesAdded change.
            notesChanged()
        End If
    End Sub

    Private Function remarksText() As String
        Dim text As String = RichTextBox.Text
        If _commentPrefix <> "" AndAlso text.StartsWith(_commentPrefix, StringComparison.Ordinal) Then
            Return text.Substring(_commentPrefix.Length)
        End If
        Return text
    End Function

    Public Sub saveText()
        _datafile.MeasurementSettings.UserRemarks = remarksText()
        saveDatafileRequest()
        ' A failed save keeps its changes listed, and the text stays unsaved.
        If _datafileChanges.isChanged Then Return
        _textChanged = False
        cmdSave.Enabled = False
        ' This stays True until the next Initialize, even after later edits are saved.
        _datafileModified = True
    End Sub

    Public ReadOnly Property unsavedText As Boolean
        Get
            Return _textChanged
        End Get
    End Property

    Public ReadOnly Property datafileModified As Boolean
        Get
            Return _datafileModified
        End Get
    End Property

    Private Sub saveDatafileRequest()
        saveCurrentDatafile(_filename)
    End Sub

    Private Sub notesChanged()
        _datafileChanges.addChange(fileChanges.Change.NotesAdded)
    End Sub

    ''' <summary>
    ''' Load the non-segmented datafile
    ''' </summary>
    Private Function LoadNonSegmentedDataFile(ByVal filepath As String) As Data.Data.DataFile
        Dim df As Data.Data.DataFile
        Try
            ''Deserialize the datafile here
            df = loadFromFile(Of Data.Data.DataFile)(filepath)
            ' The path is only set when deserializing succeeds, not for files repaired by
            ' fixOldDataFile.
            df.path = filepath
        Catch ex As System.Runtime.Serialization.SerializationException
            'Exception occured, old version of csz file. Fix it here
            df = Data.DataFunctions.fixOldDataFile(filepath)
        End Try
        df.MeasurementSettings.CytoSettings = df.SolraVikSetting

        Return df
    End Function


    Private Sub saveCurrentDatafile(ByVal newFilePath As String)
        'Updtae datafile only (and save notes which are in the dataset in the co file)

        Dim coDate = My.Computer.FileSystem.GetFileInfo(_filename).LastWriteTime
        Dim saveSucces As Boolean = False

        Dim df As Data.Data.DataFile = Nothing
        'First load the non-segmented datafile to save..
        If _datafile.MeasurementSettings.SegmentedDatafile = False Then
            ' A non-segmented file is reloaded from disk and only its remarks are replaced. A
            ' segmented file is saved from the wrapper in memory.
            df = LoadNonSegmentedDataFile(_filename)
            df.MeasurementSettings.UserRemarks = remarksText()
        End If

        If _filename = newFilePath AndAlso IO.File.Exists(_filename) Then
            ' Save to the same "datafile"
            'Create backup of datafile if not yet exist
            If IO.File.Exists(_filename & ".original") = False Then
                Dim backupFilename = _filename & ".original"
                ' The original stays in place until the new file is written.
                My.Computer.FileSystem.CopyFile(_filename, backupFilename)
                My.Computer.FileSystem.GetFileInfo(backupFilename).LastWriteTime = coDate
            End If

            Dim answer As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
            saveSucces = False

            Do
                Try
                    If _datafile.MeasurementSettings.SegmentedDatafile Then
                        _datafile.SaveToFile(_filename)
                    Else
                        'non-segmented Save...
                        SaveToFile(_filename, df)
                    End If

                    saveSucces = True
                Catch ex As Exception
                    answer = System.Windows.Forms.MessageBox.Show(String.Format("An error occurred saving the file. The file {0} could be in use, or you do not have write permissions in the directory." & vbNewLine & "{1}", _filename, ex.Message), "Save error", System.Windows.Forms.MessageBoxButtons.RetryCancel, System.Windows.Forms.MessageBoxIcon.Error)
                End Try

                ' This is parsed as (answer = Retry) = False, so the loop exits on success or on
                ' Cancel.
                If saveSucces = True OrElse answer = System.Windows.Forms.DialogResult.Retry = False Then
                    Exit Do
                End If
            Loop
        Else
            If IO.File.Exists(_filename) = True Then
                ' Ask for overwrite

                If System.Windows.MessageBox.Show(String.Format("The file {0} already exists. Do you want to overwrite it?", _filename), "Overwrite?", System.Windows.MessageBoxButton.OKCancel, System.Windows.MessageBoxImage.Warning) = System.Windows.MessageBoxResult.Cancel Then
                    Exit Sub
                End If
            End If

            Dim answer As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel
            saveSucces = False

            Do
                Try
                    If _datafile.MeasurementSettings.SegmentedDatafile Then
                        _datafile.SaveToFile(_filename)
                    Else
                        'non-segmented Save...
                        SaveToFile(_filename, df)
                    End If

                    saveSucces = True
                Catch ex As Exception
                    answer = System.Windows.Forms.MessageBox.Show(String.Format("An error occurred saving the file. The file {0} could be in use, or you do not have write permissions in the directory." & vbNewLine & "{1}", _filename, ex.Message), "Save error", System.Windows.Forms.MessageBoxButtons.RetryCancel, System.Windows.Forms.MessageBoxIcon.Error)
                End Try
            Loop While saveSucces = False AndAlso answer = System.Windows.Forms.DialogResult.Retry

        End If

        ' The change list is kept on failure, so the next prompt still lists it.
        If saveSucces Then
            ' Only clear the changes if saved succesfully
            _datafileChanges.Changes.Clear()
        End If
    End Sub

    ''' <summary>
    ''' The change list is reset whether the user answers Yes or No, so declining drops the pending
    ''' changes.
    ''' </summary>
    Public Sub saveCurrentDatafile()
        ' Save the current datafile
        If _datafileChanges.isChanged Then

            Dim s As New System.Text.StringBuilder

            s.AppendLine("This file was changed: ")
            For Each ch In _datafileChanges.Changes
                s.AppendLine(fileChanges.getText(ch))
            Next
            s.AppendLine()
            s.Append("Do you want to save these changes?")

            If MsgBox(s.ToString, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Datafile has unsaved changes") = MsgBoxResult.Yes Then
                saveCurrentDatafile(_filename)
            End If
            _datafileChanges.Reset()
        End If
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        saveText()
    End Sub
End Class
