Imports System.IO
Imports System.Reflection
Imports CytoClus4
Imports SolraVik.CytoSettings
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.GUI
Imports SolraVik.MeasurementSettings
Imports Xunit
Imports ZedGraph

''' <summary>The application's WinForms screens, driven through their own code (under Xvfb).</summary>
Public Class ScreensTests
    Implements IDisposable

    Private ReadOnly _files As New DataFileTests()
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "scr_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _cs As SolraVikSetting = Machines.getCytoSettings(Machines.Galdera_SerNr)

    Public Sub New()
        Directory.CreateDirectory(_dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _files.Dispose()
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>A data file of four generated particles (IDs 100..103, 102 imaged).</summary>
    Private Function MakeFile(name As String) As String
        Dim df = _files.NewDataFile(_cs, 4)
        Dim file = Path.Combine(_dir, name & ".cyz")
        _files.SaveSegmented(file, df, _files.MakeParticles(df, 4))
        Return file
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    <Fact>
    Public Sub ParticleViewerShowsThePulsesAndMarks()
        Dim dfw As New DataFileWrapper(MakeFile("pv"), False)
        Dim p = dfw.SplittedParticles(2)
        Using viewer As New ctrlPartViewPort()
            Dim changed As Particle = Nothing, marked As New List(Of String)
            AddHandler viewer.particleChanged, Sub(x) changed = x
            AddHandler viewer.particleMarked, Sub(id) marked.Add("+" & id)
            AddHandler viewer.particleUnMarked, Sub(id) marked.Add("-" & id)
            viewer.changeParticleRange(dfw.SplittedParticles.Select(Function(x) x.ID).ToArray())
            viewer.changeParticle(p, ChangeEvents.Raise)
            Assert.Same(p, changed)

            ' one curve per visible channel, holding that channel's pulse
            Dim pane = Find(Of ZedGraphControl)(viewer, "pulseGraph").GraphPane
            Dim visible = Enumerable.Range(0, p.ChannelData.Length).Where(Function(i) _cs.ChannelList(i).ChannelInfo IsNot Nothing AndAlso _cs.ChannelList(i).ChannelInfo.visible).ToList()
            Assert.Equal(visible.Count, pane.CurveList.Count)
            Assert.Equal(_cs.ChannelList(visible(0)).ToString(), pane.CurveList(0).Label.Text)
            Assert.Equal(p.ChannelData(visible(0)).Data, Enumerable.Range(0, pane.CurveList(0).Points.Count).Select(Function(i) CSng(pane.CurveList(0).Points(i).Y)))
            Assert.Equal("Particle 102", pane.Title.Text)
            Assert.Equal("3 / 4", Find(Of ToolStrip)(viewer, "tsViewer").Items("lblPosition").Text)

            ' marking and unmarking the shown particle
            Dim mark = Find(Of ToolStrip)(viewer, "tsViewer").Items("btnMark")
            mark.PerformClick()
            mark.PerformClick()
            Assert.Equal({"+102", "-102"}, marked)

            ' a change coming from the workspace is not echoed back
            changed = Nothing
            viewer.changeParticle(dfw.SplittedParticles(0), ChangeEvents.Suppress)
            Assert.Null(changed)
            Assert.Equal("Particle 100", pane.Title.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AddHistogramGivesTheChosenAxisAndOptions()
        Dim dfw As New DataFileWrapper(MakeFile("hist"), False)
        ' The workspace constructor adds a preview on the active work file (WPF); the data file
        ' constructor under it holds the axis and options.
        Dim dlg = CType(Activator.CreateInstance(GetType(dlgAddHist), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {dfw}, Nothing), dlgAddHist)
        Using dlg
            Assert.Equal(New SingleAxis(_cs.ChannelList(0), ChannelData.ParameterSelector.Height, _cs).Name, dlg.Definition.Axis.Name)
            Dim axis As New SingleAxis(_cs.ChannelList(2), ChannelData.ParameterSelector.Maximum, _cs)
            Find(Of GroupBox)(dlg, "grpAxis").Controls.OfType(Of ctrlAxisSelector)().Single().setValue(axis)
            Find(Of NumericUpDown)(dlg, "nudBins").Value = 64
            Find(Of CheckBox)(dlg, "chkLogScale").Checked = True
            Find(Of CheckBox)(dlg, "chkNormal").Checked = True
            Dim def = dlg.Definition
            Assert.Equal(axis.Name, def.Axis.Name)
            Assert.Equal(64, def.NumberOfBins)
            Assert.True(def.LogScale)
            Assert.True(def.OverlayNormalDistribution)
            Assert.False(def.CumulativeMode)
        End Using
    End Sub

    <Fact>
    Public Sub ColorPickerGivesTheChosenColour()
        Using dlg As New dlgColorPicker()
            dlg.Show()
            Find(Of Button)(dlg, "swatchTeal").PerformClick()
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal(Color.Teal, dlg.Color)
        End Using
    End Sub

    <Fact>
    Public Sub PreferencesGiveTheFoldersAndFlagsSetInThem()
        Dim folders As New DBFolders()
        folders.updateSourceFoldersAsync().Wait()
        Dim dataDir = Directory.CreateDirectory(Path.Combine(_dir, "data")).FullName
        Using dlg As New dlgPreferences(PreferencesTabPages_t.Folders, New PulseGraphProps(), New DotPlotProps(), "CytoClus", folders, Nothing)
            Dim resets = 0
            AddHandler dlg.resetDBfolders, Sub() resets += 1
            dlg.Show()
            Assert.Equal("tpFolders", Find(Of TabControl)(dlg, "tabPages").SelectedTab.Name)
            Assert.True(Pumped(Find(Of DBFolderListUserControl)(dlg, "ctrlFolders").addFolderAsync(dataDir)))
            Dim viz = Find(Of ComboBox)(dlg, "cmbChannelViz")
            Dim startViz = CType(viz.SelectedItem, ChannelAccessMode)
            Dim otherViz = If(CType(viz.SelectedItem, ChannelAccessMode) = ChannelAccessMode.User, ChannelAccessMode.Optical_debugging, ChannelAccessMode.User)
            viz.SelectedItem = otherViz
            Find(Of CheckBox)(dlg, "chkResetDBColumns").Checked = True
            Assert.False(Find(Of CheckBox)(dlg, "chkResetLayout").Enabled) ' no workspace open
            Find(Of Button)(dlg, "btnOK").PerformClick()

            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.Equal(1, resets)
            Assert.Contains(folders.List, Function(f) f.FolderPath.TrimEnd(Path.DirectorySeparatorChar) = dataDir)
            Assert.True(dlg.DialogResult_clearWorkspace)
            Assert.True(dlg.DialogResult_needsDBReset)
            Assert.False(dlg.DialogResult_needsFileReload)
            Assert.False(dlg.DialogResult_needsSettingsReset)

            ' the next time the preferences show the stored mode, and give back no changes
            Using again As New dlgPreferences(PreferencesTabPages_t.FileHandling, New PulseGraphProps(), New DotPlotProps(), "CytoClus", folders, Nothing)
                again.Show()
                Assert.Equal(otherViz, CType(Find(Of ComboBox)(again, "cmbChannelViz").SelectedItem, ChannelAccessMode))
                Find(Of Button)(again, "btnOK").PerformClick()
                Assert.False(again.DialogResult_clearWorkspace)
                Assert.False(again.DialogResult_needsDBReset)
            End Using
            ' back to the mode the other tests load files with
            Using back As New dlgPreferences(PreferencesTabPages_t.DataProcessing, New PulseGraphProps(), New DotPlotProps(), "CytoClus", folders, Nothing)
                back.Show()
                Find(Of ComboBox)(back, "cmbChannelViz").SelectedItem = startViz
                Find(Of Button)(back, "btnOK").PerformClick()
            End Using
        End Using
    End Sub

    ''' <summary>The result of a task whose steps run on the window's message loop (30 s at most).</summary>
    Private Shared Function Pumped(Of T)(task As Task(Of T)) As T
        Dim watch = Stopwatch.StartNew()
        While Not task.IsCompleted AndAlso watch.Elapsed.TotalSeconds < 30
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Return task.Result
    End Function

    <Fact>
    Public Sub ExportingProgressRunsABatchExportToItsEnd()
        Dim files = New List(Of String) From {MakeFile("b1"), MakeFile("b2")}
        Dim outDir = Directory.CreateDirectory(Path.Combine(_dir, "out")).FullName
        Dim es As New ExportSettings With {.OutputDirectory = outDir, .SelectedSets = {DefaultSet.DefaultName},
            .SelectedListmodeChannels = {_cs.ChannelList(1).Description}, .SelectedListmodeParameters = {"Maximum"},
            .ListmodeExport = True, .ListMode_csv = True}
        Dim sets As New SetsList From {New DefaultSet(New DataFileWrapper(files(0), False), Color.Gray, 0, True)}
        Using dlg As New dlgExportingProgress(New MultipleCyzFileExporter(es, 2))
            dlg.start(files, sets)
            ' Close it as a user would once it says Close; hide it (ends ShowDialog) after a minute.
            Dim watch = Stopwatch.StartNew()
            Using tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler tmr.Tick, Sub()
                                         Dim btn = Find(Of Button)(dlg, "btnCancel")
                                         If btn.Text = "Close" Then
                                             tmr.Stop()
                                             btn.PerformClick()
                                         ElseIf watch.Elapsed.TotalSeconds > 60 Then
                                             tmr.Stop()
                                             dlg.Hide()
                                         End If
                                     End Sub
                tmr.Start()
                dlg.ShowDialog()
            End Using
            Assert.Equal("Export finished.", Find(Of System.Windows.Forms.Label)(dlg, "lblMessage").Text)
            Assert.Equal(100, Find(Of ProgressBar)(dlg, "pbExport").Value)
        End Using
        For Each f In {"b1", "b2"}
            Assert.Equal(5, File.ReadAllLines(Directory.GetFiles(outDir, f & "_Default*_Listmode.csv").Single()).Length)
        Next
    End Sub

    <Fact>
    Public Sub ImageFocusLimitsKeepTheMinimumBelowTheMaximumAtTheTop()
        Using limits As New ctrlImageFocusLimits()
            limits.Enabled = True
            Dim nudMin = Find(Of NumericUpDown)(limits, "nudFocusRangeMin")
            Dim nudMax = Find(Of NumericUpDown)(limits, "nudFocusRangeMax")
            nudMax.Value = nudMax.Maximum
            Dim last As Single() = Nothing
            AddHandler limits.ImageFocusLimitsChanged, Sub(lower, upper) last = {lower, upper}
            nudMin.Value = nudMax.Maximum
            Assert.Equal(19.9D, nudMin.Value)
            Assert.Equal(20D, nudMax.Value)
            Assert.Equal({19.9F, 20.0F}, last)
        End Using
    End Sub

    <Fact>
    Public Sub ExportImagesKeepsTheLockedRatioWithinTheSizeLimits()
        Dim pane As New GraphPane(New RectangleF(0, 0, 800, 100), "", "", "")
        Using dlg As New dlgExportImages(pane, New DotPlotProps(), "")
            dlg.Show()
            Dim numHeight = Find(Of NumericUpDown)(dlg, "numHeight")
            Dim numWidth = Find(Of NumericUpDown)(dlg, "numWidth")
            numHeight.Value = 10
            Assert.Equal(30D, numWidth.Value)
            Assert.Equal(3.75D, numHeight.Value)
        End Using
    End Sub

    <Fact>
    Public Sub LongJobReportsAFailedJob()
        Using dlg As New dlgLongJob("Job", Sub(sender, e) Throw New IOException("disk full"), WhenFinished.WaitForOk, Cancel.Allowed)
            Dim watch = Stopwatch.StartNew()
            Using tmr As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler tmr.Tick, Sub()
                                         If Find(Of Button)(dlg, "btnOK").Enabled OrElse watch.Elapsed.TotalSeconds > 30 Then
                                             tmr.Stop()
                                             dlg.Hide()
                                         End If
                                     End Sub
                tmr.Start()
                dlg.ShowDialog()
            End Using
            Assert.Equal("Failed: disk full", Find(Of System.Windows.Forms.Label)(dlg, "lblMessage").Text)
        End Using
    End Sub
End Class
