Imports System.IO
Imports SolraVik
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.GPS
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.GUI
Imports SolraVik.MeasurementSettings
Imports Xunit

''' <summary>SolraVik's WinForms controls and dialogs under Xvfb, driven through their own methods and handlers.</summary>
Public Class GuiTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "gui_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galdera_SerNr)
    Private ReadOnly _iifCs As SolraVikSetting = Machines.getCytoSettings(Machines.Garnetia_SerNr) ' with the image camera

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    Private Shared Function Find(Of T As Control)(root As Control, name As String) As T
        Return DirectCast(root.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Runs a modal dialog; once it shows, a timer hands its form to act (which ends it). Any error closes the form and is rethrown here.</summary>
    Private Shared Function Drive(show As Func(Of DialogResult), getForm As Func(Of Form), act As Action(Of Form)) As DialogResult
        Dim failure As Exception = Nothing
        Dim res As DialogResult
        Using tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick,
                Sub()
                    Dim f = getForm()
                    If f Is Nothing OrElse Not f.Visible Then Return
                    tmr.Stop()
                    Try
                        act(f)
                    Catch ex As Exception
                        failure = ex
                    End Try
                    If f.Visible Then f.Close()
                End Sub
            tmr.Start()
            res = show()
        End Using
        If failure IsNot Nothing Then Throw New Exception("dialog driver failed", failure)
        Return res
    End Function

    ''' <summary>Imaged particles (IDs 1..n) of the preset, each with its own drawn image.</summary>
    Private Function ImagedParticles(n As Integer) As List(Of ImagedParticle)
        Dim df = _files.NewDataFile(_iifCs, n)
        Dim res As New List(Of ImagedParticle)
        For i = 1 To n
            Dim p = Generator.generateParticleFj(30, 80 + 20 * i, _iifCs, df.MeasurementSettings)
            Dim ms As New MemoryStream()
            Using bmp As New Bitmap(30 + 10 * i, 20 + 5 * i)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.Black)
                    g.FillEllipse(Brushes.White, 5, 5, 10 * i, 8)
                End Using
                bmp.Save(ms, Imaging.ImageFormat.Png)
            End Using
            res.Add(New ImagedParticle(p.ChannelData_Hardware.ToArray(), i, _iifCs, df.MeasurementSettings, ms))
        Next
        Return res
    End Function

    Private Function NewDataFileWrapper() As DataFileWrapper
        Dim df = _files.NewDataFile(_cs, 3)
        Dim file = Path.Combine(_dir, "gui.cyz")
        _files.SaveSegmented(file, df, _files.MakeParticles(df, 3))
        Return New DataFileWrapper(file, False)
    End Function

    <Fact>
    Public Sub AxisSelector_ListsChannelsAndParameters_ReturnsChosenAxis()
        Dim dfw = NewDataFileWrapper()
        Using frm As New Form, sel As New ctrlAxisSelector(dfw) With {.Dock = DockStyle.Fill}
            frm.Controls.Add(sel)
            frm.Show()
            Dim chosen As Axis = Nothing
            AddHandler sel.NewAxisSelected, Sub(a) chosen = a
            Dim views = AllControls(sel).OfType(Of ListView)().ToList()
            Assert.Equal(2, views.Count)
            Assert.Equal(dfw.CytoSettings.ChannelList.Select(Function(c) c.ToString()), views(0).Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal(ChannelData.ParameterNames, views(1).Items.Cast(Of ListViewItem).Select(Function(i) i.Text))

            ' the user picks channel 2 and "Maximum"
            views(0).Items(2).Selected = True
            views(1).Items(Array.IndexOf(ChannelData.ParameterNames, "Maximum")).Selected = True
            Application.DoEvents()
            Assert.True(sel.isComplete)
            Dim ax = Assert.IsType(Of SingleAxis)(sel.Axis)
            Assert.Same(dfw.CytoSettings.ChannelList(2), ax.Channel)
            Assert.Equal(ChannelData.ParameterSelector.Maximum, ax.Parameter)
            Assert.Same(sel.Axis, chosen)

            ' a ratio axis set in code comes back as it was given
            Dim ratio As New RatioAxis(New SingleAxis(dfw.CytoSettings.ChannelList(1), ChannelData.ParameterSelector.Total, dfw.CytoSettings),
                                       New SingleAxis(dfw.CytoSettings.ChannelList(3), ChannelData.ParameterSelector.Length, dfw.CytoSettings))
            sel.setValue(ratio)
            Dim r = Assert.IsType(Of RatioAxis)(sel.Axis)
            Assert.Same(dfw.CytoSettings.ChannelList(1), r.AxisNumerator.Channel)
            Assert.Equal(ChannelData.ParameterSelector.Total, r.AxisNumerator.Parameter)
            Assert.Same(dfw.CytoSettings.ChannelList(3), r.AxisDenominator.Channel)
            Assert.Equal(ChannelData.ParameterSelector.Length, r.AxisDenominator.Parameter)
        End Using
    End Sub

    <Fact>
    Public Sub ChannelParameterSelector_Dropdowns_ReturnChosenAxis()
        Using frm As New Form, sel As New ctrlChannelParameterSelector(_cs, ctrlChannelParameterSelector.channelParameterSelectorMode.dropdowns)
            frm.Controls.Add(sel)
            frm.Show()
            Dim channel As ChannelWrapper = Nothing, parameter As ChannelData.ParameterSelector = -1
            AddHandler sel.NewChannel, Sub(ByRef c) channel = c
            AddHandler sel.NewParameter, Sub(ByRef p) parameter = p
            Dim channels = AllControls(sel).OfType(Of ctrlChannelComboBox)().Single()
            Dim parameters = AllControls(sel).OfType(Of ctrlParameterComboBox)().Single()
            Assert.Equal(_cs.ChannelList.Select(Function(c) c.ToString()), channels.Items.Cast(Of String))
            Assert.Equal(ChannelData.ParameterNames, parameters.Items.Cast(Of String))
            Assert.False(sel.isComplete)
            channels.SelectedIndex = 1
            parameters.SelectedIndex = Array.IndexOf(ChannelData.ParameterNames, "Length")
            Application.DoEvents()
            Assert.Same(_cs.ChannelList(1), channel)
            Assert.Equal(ChannelData.ParameterSelector.Length, parameter)
            Assert.True(sel.isComplete)
            Assert.Same(_cs.ChannelList(1), sel.Axis.Channel)
            Assert.Equal(ChannelData.ParameterSelector.Length, sel.Axis.Parameter)
        End Using
        ' the designer's placeholder items stand for no channel
        Using frm As New Form, sel As New ctrlChannelParameterSelector()
            frm.Controls.Add(sel)
            frm.Show()
            Dim channel As ChannelWrapper = Nothing
            AddHandler sel.NewChannel, Sub(ByRef c) channel = c
            AllControls(sel).OfType(Of ctrlChannelComboBox)().Single().SelectedIndex = 0
            Application.DoEvents()
            Assert.Null(channel)
        End Using
    End Sub

    <Fact>
    Public Sub ParameterChannelSelectorTable_ReturnsCheckedCells()
        Using frm As New Form, table As New ctrlParameterChannelSelectorTable(_cs)
            frm.Controls.Add(table)
            frm.Show()
            Dim grid = AllControls(table).OfType(Of DataGridView)().Single()
            Assert.Equal(_cs.ChannelList.Count + 1, grid.ColumnCount)
            grid.Rows(2).Cells(3).Value = True ' parameter 2, channel 2
            Dim sel = table.getSelectionArray()
            Assert.Equal(ChannelData.ParameterNames.Length, sel.GetLength(0))
            Assert.Equal(_cs.ChannelList.Count, sel.GetLength(1))
            Assert.True(sel(2, 2))
            Assert.Equal(1, sel.Cast(Of Boolean).Count(Function(b) b))
        End Using
    End Sub

    <Fact>
    Public Sub ParameterChannelSelectorTable_LoadedAgainForOtherMachine_HasItsChannels()
        Using frm As New Form, table As New ctrlParameterChannelSelectorTable(_cs)
            frm.Controls.Add(table)
            table.initialize(_iifCs)
            frm.Show()
            Dim sel = table.getSelectionArray()
            Assert.Equal(_iifCs.ChannelList.Count, sel.GetLength(1))
            Assert.Equal(0, sel.Cast(Of Boolean).Count(Function(b) b))
        End Using
    End Sub

    <Fact>
    Public Sub SmallWidgets_Open()
        Using frm As New Form, tt As New TimeText With {.Maximum = 100}, cb As New CheckButton With {.Location = New Point(0, 40), .Checked = True}
            frm.Controls.AddRange({tt, cb})
            frm.Show()
            Application.DoEvents()
            tt.TotalSeconds = 150
            Assert.Equal(100, tt.TotalSeconds) ' kept to the maximum
        End Using
    End Sub

    Private Shared Iterator Function AllControls(root As Control) As IEnumerable(Of Control)
        For Each c As Control In root.Controls
            Yield c
            For Each cc In AllControls(c)
                Yield cc
            Next
        Next
    End Function

    <Fact>
    Public Sub ThumbNailPanel_ShowsParticleImage()
        Dim p = ImagedParticles(2)(1)
        Dim wrapper As New ParticleImageWrapper(p) With {.mySet = New DefaultSet(Color.Green)}
        Using frm As New Form, tile As New ctrlThumbNailPanel(wrapper, True, True)
            wrapper.Thumbnail = tile
            frm.Controls.Add(tile)
            frm.Show()
            Application.DoEvents()
            Assert.Equal(p.Image.Size, tile.Image.Size)
            Assert.StartsWith("2(", Find(Of Label)(tile, "lblFileName").Text)
            Dim clicked = False
            AddHandler tile.ThumbnailClick, Sub(s, e) clicked = True
            Using bmp As New Bitmap(tile.Width, tile.Height)
                tile.DrawToBitmap(bmp, New Rectangle(Point.Empty, tile.Size))
                ' the particle's white blob shows in the drawing board
                Assert.Contains(Enumerable.Range(0, bmp.Width).SelectMany(Function(x) Enumerable.Range(0, bmp.Height).Select(Function(y) bmp.GetPixel(x, y))),
                                Function(c) c.R > 200 AndAlso c.G > 200 AndAlso c.B > 200)
            End Using
        End Using
    End Sub

    Private Class Messenger
        Implements TerminalTextMessenger
        Public Event ClearTerminal() Implements TerminalTextMessenger.ClearTerminal
        Public Event newTerminalTextMessage(s As String, newline As Boolean, c As Color) Implements TerminalTextMessenger.newTerminalTextMessage
        Public Sub Say(s As String, c As Color)
            RaiseEvent newTerminalTextMessage(s, True, c)
        End Sub
        Public Sub Clear()
            RaiseEvent ClearTerminal()
        End Sub
    End Class

    <Fact>
    Public Sub TerminalControl_ShowsMessages()
        Dim m As New Messenger
        Using frm As New Form, term As New TerminalControl
            frm.Controls.Add(term)
            frm.Show()
            term.init(m, "test")
            Dim printed = 0
            AddHandler term.MessagePrinted, Sub() printed += 1
            m.Say("pump started", Color.Green)
            m.Say("pump failed", Color.Red)
            Dim box = Find(Of RichTextBox)(term, "TextboxTerminal")
            Assert.Equal(2, printed)
            Assert.Contains(": pump started", box.Text)
            Assert.Contains(": pump failed", box.Text)
            m.Clear()
            Assert.Equal("", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DrawingBoard_DrawsImageZoomed()
        Using img As New Bitmap(40, 30)
            Using g = Graphics.FromImage(img)
                g.Clear(Color.Red)
                g.FillRectangle(Brushes.Blue, 20, 0, 20, 30)
            End Using
            Using board As New DrawingBoard With {.Size = New Size(80, 60), .Image = img.Clone()}, bmp As New Bitmap(80, 60)
                board.ZoomToFit()
                Assert.Equal(2.0, board.ZoomFactor)
                Using g = Graphics.FromImage(bmp)
                    board.DrawImage(g)
                End Using
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(10, 30).ToArgb())
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(70, 30).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ImageExport_WritesChosenParticlesImagesToChosenFolder()
        Dim particles = ImagedParticles(3)
        Dim target = Path.Combine(_dir, "export")
        Directory.CreateDirectory(target)
        Using dlg As New ImageExport
            dlg.FileDlgCaption = "Select Save Folder"
            dlg.FileDlgFilter = "PNG (*.png)|*.png|JPEG (*.jpg)|*.jpg"
            dlg.FileDlgFilterIndex = 2
            dlg.FileDlgType = Win32Types.FileDialogType.DLG_SHOW_FILE_SAVE_DLG_ADVANCED
            dlg.FileDlgInitialDirectory = _dir
            dlg.FileDlgFileName = "particle"
            Dim res = Drive(Function() dlg.ShowDialog(), Function() dlg.FindForm(),
                            Sub(f)
                                Assert.Same(f, dlg.Parent) ' the options are shown in the dialog
                                Find(Of TextBox)(f, "txtFileName").Text = Path.Combine(target, "cells")
                                Find(Of ComboBox)(f, "cmbType").SelectedIndex = 0
                                dlg.chkSaveOriginal.Checked = True
                                dlg.chkShowParticleId.Checked = True
                                Find(Of Button)(f, "btnOk").PerformClick()
                            End Sub)
            Assert.Equal(DialogResult.OK, res)
            Assert.Equal(Path.Combine(target, "cells"), dlg.FileDlgFileName)
            Assert.Equal(1, dlg.FileDlgFilterIndex)
            Assert.True(dlg.chkSaveOriginal.Checked)

            ' the caller writes each chosen particle with the chosen options
            For Each p In particles.Take(2)
                Dim img = CytoImage.AddTextInfo(p.Image, dlg.chkShowScaleBar.Checked, _iifCs.iif.ImageScaleMuPerPixel, dlg.chkShowParticleId.Checked, p.ID)
                img.Save(Path.Combine(Path.GetDirectoryName(dlg.FileDlgFileName), Path.GetFileName(dlg.FileDlgFileName) & "_" & p.ID & ".png"), Imaging.ImageFormat.Png)
            Next
        End Using
        Assert.Equal({"cells_1.png", "cells_2.png"}, Directory.GetFiles(target).Select(AddressOf Path.GetFileName).OrderBy(Function(s) s))
        Using saved As New Bitmap(Path.Combine(target, "cells_2.png"))
            Assert.Equal(particles(1).Image.Size, saved.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ImageOverviewExport_WritesOneOverviewImage()
        Dim particles = ImagedParticles(4)
        Using dlg As New ImageOverviewExport
            dlg.FileDlgType = Win32Types.FileDialogType.DLG_SHOW_FILE_SAVE_DLG_ADVANCED
            dlg.FileDlgFilter = "PNG (*.png)|*.png"
            dlg.FileDlgAddExtension = True
            dlg.FileDlgInitialDirectory = _dir
            dlg.FileDlgFileName = "overview"
            Dim res = Drive(Function() dlg.ShowDialog(), Function() dlg.FindForm(),
                            Sub(f)
                                dlg.chkTargetWidth.Checked = True
                                Assert.True(dlg.nupTargetWidth.Enabled)
                                dlg.nupTargetWidth.Value = 100
                                Find(Of Button)(f, "btnOk").PerformClick()
                            End Sub)
            Assert.Equal(DialogResult.OK, res)
            Assert.Equal(Path.Combine(_dir, "overview.png"), dlg.FileDlgFileName)

            Dim images = particles.Select(Function(p) CytoImage.AddTextInfo(p.Image, dlg.chkShowScaleBar.Checked, _iifCs.iif.ImageScaleMuPerPixel, dlg.chkShowParticleId.Checked, p.ID)).
                                   OrderByDescending(Function(im) Math.Max(im.Width, im.Height)).ToList()
            Dim root = Utils.ImagePacking.GeneratePacking(images, dlg.chkTargetWidth.Checked, CInt(dlg.nupTargetWidth.Value))
            Using bmp As New Bitmap(root.Width, root.Height)
                Utils.ImagePacking.DrawNodes(bmp, root)
                bmp.Save(dlg.FileDlgFileName, Imaging.ImageFormat.Png)
            End Using
        End Using
        Assert.Equal({Path.Combine(_dir, "overview.png")}, Directory.GetFiles(_dir, "*.png"))
        Using saved As New Bitmap(Path.Combine(_dir, "overview.png"))
            Assert.Equal(100, saved.Width) ' the widest image (70 px) packed into the target width
            Assert.True(saved.Height >= particles.Max(Function(p) p.Image.Height))
        End Using
    End Sub

    <Fact>
    Public Sub FileDialogControlBase_Cancel_KeepsFileName()
        Using dlg As New ImageExport With {.FileDlgInitialDirectory = _dir, .FileDlgFileName = "particle"}
            Dim res = Drive(Function() dlg.ShowDialog(), Function() dlg.FindForm(),
                            Sub(f)
                                Find(Of TextBox)(f, "txtFileName").Text = "other"
                                Find(Of Button)(f, "btnCancel").PerformClick()
                            End Sub)
            Assert.Equal(DialogResult.Cancel, res)
            Assert.Equal("particle", dlg.FileDlgFileName)
            Assert.Null(dlg.Parent) ' the options panel is handed back, not disposed with the dialog
            Assert.False(dlg.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub DBExportDialog_ReturnsSettingsTheUserSet()
        Dim sets As New SetsList
        sets.Add(New gateBasedSet("big", Color.Red))
        sets.Add(New gateBasedSet("small", Color.Blue))
        Dim settingsIn As New ExportSettings With {.OutputDirectory = "", .SelectedSets = {}, .SelectedListmodeChannels = {}, .SelectedListmodeParameters = {},
                                                   .SelectedStatisticsChannels = {}, .SelectedStatisticsParameters = {},
                                                   .IIFImageFormatType = Imaging.ImageFormat.Png.Guid, .OverViewImageExportType = Imaging.ImageFormat.Jpeg.Guid}
        Using dlg As New dlgDBExportNew(settingsIn, _cs.ChannelList, 7, sets, _cs, 2, ";", ",", "", True)
            Dim res = Drive(Function() dlg.ShowDialog(), Function() dlg,
                            Sub(f)
                                Find(Of TextBox)(dlg, "tbOutputDirectory").Text = _dir
                                Dim exports = Find(Of CheckedListBox)(dlg, "clbExports")
                                exports.SetItemChecked(1, True) ' Listmode parameters (the tab given: 2)
                                Assert.Equal(1, exports.SelectedIndex)
                                Find(Of CheckedListBox)(dlg, "clbSets").SetItemChecked(1, True)
                                Find(Of CheckedListBox)(dlg, "clbListmodeChannels").SetItemChecked(0, True)
                                Find(Of CheckedListBox)(dlg, "clbListmodeParameters").SetItemChecked(Array.IndexOf(ChannelData.ParameterNames, "Total"), True)
                                Find(Of Button)(dlg, "btnRunInteractive").PerformClick()
                            End Sub)
            Assert.Equal(DialogResult.OK, res)
            Assert.True(dlg.RunInteractive)
            Assert.Equal(2, dlg.TabVisible)
            Dim s = dlg.ExportSettings
            Assert.Equal(_dir, s.OutputDirectory)
            Assert.True(s.ListmodeExport)
            Assert.True(s.ListMode_csv) ' no format chosen: CSV
            Assert.False(s.Summary)
            Assert.Equal({"small"}, s.SelectedSets)
            Assert.Equal({_cs.ChannelList.First(Function(c) c.ChannelInfo.visible).ChannelInfo.name}, s.SelectedListmodeChannels)
            Assert.Equal({"Total"}, s.SelectedListmodeParameters)
            Assert.Equal(";", s.delimiter)
            Assert.Equal(_cs.SerialNumber, s.SerialNumber)
        End Using
    End Sub

    <Fact>
    Public Sub FolderSelector_ReturnsCheckedFolders()
        For Each d In {"a", "a/c", "b"}
            Directory.CreateDirectory(Path.Combine(_dir, d))
        Next
        Dim a = Path.Combine(_dir, "a"), b = Path.Combine(_dir, "b")
        Using frm As New Form, sel As New ctrlFolderSelector With {.Dock = DockStyle.Fill}
            frm.Controls.Add(sel)
            frm.Show()
            sel.Initialize(New List(Of String) From {a})
            Assert.Equal({a}, sel.selectedPaths)
            Dim tree = AllControls(sel).OfType(Of Raccoom.Windows.Forms.TreeViewFolderBrowser)().Single()
            Dim nodeA = tree.SelectedNode
            Assert.Equal(a, nodeA.Tag)
            Assert.True(nodeA.Checked)
            ' the user checks b (a sibling of a) ...
            nodeA.Parent.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "b").Checked = True
            Assert.Equal({a, b}, sel.selectedPaths.OrderBy(Function(s) s))
            ' ... unchecks a, and checks it again with sub folders
            nodeA.Checked = False
            Assert.Equal({b}, sel.selectedPaths)
            tree.CheckboxBehaviorMode = Raccoom.Windows.Forms.CheckboxBehaviorMode.RecursiveChecked
            nodeA.Checked = True
            Assert.Equal({a, Path.Combine(a, "c"), b}, sel.selectedPaths.OrderBy(Function(s) s))
        End Using
    End Sub

    <Fact>
    Public Sub GpsControlAndMap_OpenWithTrackInfo()
        Dim df = _files.NewDataFile(_cs, 1)
        _cs.enableGPS = True
        df.MeasurementInfo.startFlushTime = 0
        df.MeasurementInfo.endAcquireTime = 100
        Dim t0 = df.MeasurementInfo.MeasurementStart
        df.MeasurementInfo.GPSData = New List(Of GPSCoordinate) From {
            New GPSCoordinate("GPGGA,120000.00,5200.0000,N,00400.0000,E,1", t0.AddSeconds(10)),
            New GPSCoordinate("GPRMC,120001.00", t0.AddSeconds(11)),
            New GPSCoordinate("GPGGA,120100.00,5201.0000,N,00400.0000,E,1", t0.AddSeconds(70))}
        Dim dfw As New DataFileWrapper(df, False)
        Using frm As New Form, gps As New ctrlGPS(dfw)
            frm.Controls.Add(gps)
            frm.Show()
            Application.DoEvents()
            Dim info = Find(Of Label)(gps, "lblInfo").Text
            Assert.Contains("Start location: 5200.0000 N 00400.0000 E", info)
            Assert.Contains("End location: 5201.0000 N 00400.0000 E", info)
            Assert.Contains("Total distance: 1.85 km", info)
            gps.ZoomIn()
        End Using
        Using map As New frmGPSmap(New List(Of PointF) From {New PointF(52.0F, 4.0F), New PointF(52.1F, 4.1F)})
            map.Show()
            Application.DoEvents()
            map.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CustomFormAndToolStripEx_Open()
        Using main As New Form With {.IsMdiContainer = True}
            main.Show()
            Using cf As New CustomForm(main), ts As New ToolStripEx
                ts.Items.Add("x")
                cf.Controls.Add(ts)
                cf.Show()
                Application.DoEvents()
                Assert.True(cf.Visible)
                cf.Close()
            End Using
        End Using
    End Sub
End Class
