Imports SolraVik.Win32Types

Namespace GUI

    ''' <summary>Where the options panel sits in the file dialog.</summary>
    Public Enum AddonWindowLocation
        Bottom
    End Enum

    ''' <summary>
    ''' A file dialog with export options: the derived control holds the options. ShowDialog shows
    ''' them in one window with the file name, the file type and a Browse button to the standard
    ''' file dialog; on OK the chosen path is in FileDlgFileName and the type in FileDlgFilterIndex.
    ''' </summary>
    Public Class FileDialogControlBase
        Inherits UserControl

        Public Property FileDlgType As FileDialogType
        Public Property FileDlgCaption As String = ""
        Public Property FileDlgOkCaption As String = "OK"
        Public Property FileDlgFileLabel As String = "File name:"
        Public Property FileDlgFilter As String = ""
        Public Property FileDlgFilterIndex As Integer = 1
        Public Property FileDlgDefaultExt As String = ""
        Public Property FileDlgAddExtension As Boolean
        Public Property FileDlgCheckFileExists As Boolean
        Public Property FileDlgInitialDirectory As String = ""
        Public Property FileDlgFileName As String = ""
        Public Property FileDlgDefaultViewMode As FolderViewMode
        Public Property FileDlgStartLocation As AddonWindowLocation

        Private ReadOnly Property IsSaveDialog As Boolean
            Get
                Return FileDlgType <> FileDialogType.OpenFileDlg AndAlso FileDlgType <> FileDialogType.OFD_OPEN
            End Get
        End Property

        ''' <summary>Shows the dialog set up from a standard file dialog and hands the chosen file back to it.</summary>
        Public Function ShowDialogExt(fdlg As FileDialog, owner As IWin32Window) As DialogResult
            FileDlgCaption = fdlg.Title
            FileDlgFilter = fdlg.Filter
            FileDlgFilterIndex = fdlg.FilterIndex
            FileDlgInitialDirectory = fdlg.InitialDirectory
            FileDlgFileName = fdlg.FileName
            FileDlgDefaultExt = fdlg.DefaultExt
            FileDlgAddExtension = fdlg.AddExtension
            FileDlgCheckFileExists = fdlg.CheckFileExists
            Dim res = ShowDialog(owner)
            If res = DialogResult.OK Then
                fdlg.FileName = FileDlgFileName
                fdlg.FilterIndex = FileDlgFilterIndex
            End If
            Return res
        End Function

        Public Function ShowDialog(Optional owner As IWin32Window = Nothing) As DialogResult
            Dim width = Math.Max(Me.Width, 460)
            Dim filter = If(FileDlgFilter, "").Split("|"c)
            Using frm As New Form With {.Text = FileDlgCaption, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
                                        .ShowInTaskbar = False, .StartPosition = FormStartPosition.CenterParent}
                Dim txt As New TextBox With {.Name = "txtFileName", .Location = New Point(110, 10), .Width = width - 210,
                                             .Text = If(String.IsNullOrEmpty(FileDlgInitialDirectory), FileDlgFileName, Path.Combine(FileDlgInitialDirectory, FileDlgFileName))}
                Dim btnBrowse As New Button With {.Name = "btnBrowse", .Text = "Browse...", .Location = New Point(width - 90, 8), .Width = 80}
                Dim cmbType As New ComboBox With {.Name = "cmbType", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(110, 40), .Width = width - 210}
                For i = 0 To filter.Length - 2 Step 2
                    cmbType.Items.Add(filter(i))
                Next
                If cmbType.Items.Count > 0 Then cmbType.SelectedIndex = Math.Max(1, Math.Min(FileDlgFilterIndex, cmbType.Items.Count)) - 1
                Dim top = 70 + Me.Height + 8
                Dim btnOk As New Button With {.Name = "btnOk", .Text = FileDlgOkCaption, .Location = New Point(width - 170, top), .Width = 75}
                Dim btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(width - 85, top), .Width = 75}
                frm.Controls.AddRange({New Label With {.Text = FileDlgFileLabel, .Location = New Point(8, 13), .AutoSize = True}, txt, btnBrowse,
                                       New Label With {.Text = If(IsSaveDialog, "Save as type:", "Files of type:"), .Location = New Point(8, 43), .AutoSize = True}, cmbType,
                                       btnOk, btnCancel})
                Me.Location = New Point(0, 70)
                frm.Controls.Add(Me)
                frm.ClientSize = New Size(width, top + 35)
                frm.AcceptButton = btnOk
                frm.CancelButton = btnCancel

                AddHandler btnBrowse.Click,
                    Sub()
                        Dim fd As FileDialog
                        Try
                            fd = If(IsSaveDialog, CType(New SaveFileDialog, FileDialog), New OpenFileDialog)
                        Catch ex As ArgumentException ' Mono's file dialog fails where a mount point is listed twice
                            btnBrowse.Enabled = False
                            MessageBox.Show(frm, "The file browser cannot open here (" & ex.Message & "). Type the file name instead.", FileDlgCaption)
                            Return
                        End Try
                        Using fd
                            fd.Title = FileDlgCaption
                            fd.Filter = FileDlgFilter
                            fd.FilterIndex = cmbType.SelectedIndex + 1
                            fd.DefaultExt = FileDlgDefaultExt
                            fd.AddExtension = FileDlgAddExtension
                            fd.CheckFileExists = FileDlgCheckFileExists
                            fd.InitialDirectory = Path.GetDirectoryName(txt.Text)
                            fd.FileName = Path.GetFileName(txt.Text)
                            If fd.ShowDialog(frm) = DialogResult.OK Then
                                txt.Text = fd.FileName
                                If cmbType.Items.Count > 0 Then cmbType.SelectedIndex = fd.FilterIndex - 1
                            End If
                        End Using
                    End Sub

                AddHandler btnOk.Click,
                    Sub()
                        Dim name = txt.Text.Trim()
                        If Not Path.IsPathRooted(name) Then name = Path.Combine(If(FileDlgInitialDirectory, ""), name)
                        If FileDlgAddExtension AndAlso Path.GetExtension(name) = "" Then name &= "." & ChosenExtension(filter, cmbType.SelectedIndex)
                        If FileDlgCheckFileExists AndAlso Not File.Exists(name) Then
                            MessageBox.Show(frm, name & Environment.NewLine & "File not found.", FileDlgCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return
                        End If
                        FileDlgFileName = name
                        If cmbType.Items.Count > 0 Then FileDlgFilterIndex = cmbType.SelectedIndex + 1
                        frm.DialogResult = DialogResult.OK
                    End Sub

                Try
                    Return frm.ShowDialog(owner)
                Finally
                    frm.Controls.Remove(Me)
                End Try
            End Using
        End Function

        ''' <summary>The extension of the chosen file type's first pattern ("*.png" gives "png"), else the default one.</summary>
        Private Function ChosenExtension(filter As String(), index As Integer) As String
            If index >= 0 AndAlso 2 * index + 1 < filter.Length Then
                Dim ext = Path.GetExtension(filter(2 * index + 1).Split(";"c)(0)).TrimStart("."c)
                If ext <> "" AndAlso ext <> "*" Then Return ext
            End If
            Return FileDlgDefaultExt
        End Function

    End Class

End Namespace
