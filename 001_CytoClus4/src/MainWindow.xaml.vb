' Main window of the desktop analysis program. It opens .cyz data files into a workspace tied to
' one instrument serial number, restores and saves workspaces, and connects menus, toolbar buttons
' and the database view to the one WorkspaceController held in _wsc. Opening a file goes through
' RegisterOpening, which keeps out duplicate opens, then WorkFile loading and a check that the
' file's instrument matches the workspace, and ends in GUIFileOpen, which enables or disables
' controls by whether any work files are loaded. Workspaces are swapped only through
' connectWorkspace and closeWorkspace, which move the changed and file-closed event handlers along
' with _wsc. An autoresume file per serial number is written on close and before most workspace
' switches, and resumeWorkspace reads it back.
Imports SolraVik
Imports SolraVik.Data
Imports SolraVik.Data.Analysis
Imports SolraVik.Serializing
Imports SolraVik.Data.ParticleHandling.Channel
Imports Utils
Imports System.ComponentModel
Imports System.Runtime.ExceptionServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.AvalonDock.Layout.Serialization
Imports System.Diagnostics.CodeAnalysis.SuppressMessageAttribute

Partial Public Class MainWindow
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Settings files handed to the database view at startup: source folders, column layout and
    ''' table state. resetDBfolders rewrites the folders file, and a database reset in the
    ''' preferences deletes the columns file.
    ''' </summary>
    Public Shared dbfoldersfile As String = Dirs.stdSettingsDirPath + "ccdbfolders.dat"
    Public Shared dbcolumnsfile As String = Dirs.stdSettingsDirPath + "ccdbcolumns.dat"
    Public Shared dbtablefile As String = Dirs.stdSettingsDirPath + "ccdbtable.dat"
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' Runs with cancellation and progress enabled; on closing, a pending run is asked to cancel
    ''' and given up to five seconds, tracked through _fileOpenerDone.
    ''' </summary>
    Private WithEvents _fileOpener As BackgroundWorker = New BackgroundWorker()
    ''' <summary>
    ''' Created signalled, meaning no opening run is busy; the closing handler treats an unsignalled
    ''' event as a run still in progress.
    ''' </summary>
    Private _fileOpenerDone As New System.Threading.ManualResetEvent(True)
    Private WithEvents _openingFileDialog As dlgOpeningFile
    Private _wsc As WorkspaceController
    ''' <summary>
    ''' Snapshot of the docking layout taken once after the window has loaded and rewound to
    ''' position 0; the preferences can pass it to SaveAutoResume to bring back the startup layout.
    ''' </summary>
    Private _resetLayout As System.IO.MemoryStream
    Private isClosing As Boolean
    Private _productName As String
    ''' <summary>
    ''' Paths whose opening is in progress; the list is also the lock object for RegisterOpening,
    ''' RegisterOpened and FileOpeningActive, so each check and update happens as one step.
    ''' </summary>
    Private _currentlyOpening As New List(Of String)
    Private _statusUpdateTimer As DispatcherTimer
    Private _defaultProgressBrush As Brush
    ''' <summary>
    ''' Total physical memory in bytes, read once in the constructor; UpdateStatusBar divides the
    ''' process's private memory by it to fill the memory bar.
    ''' </summary>
    Private ReadOnly _maxMemory As ULong

    ''' <summary>
    ''' Only logs the exception as fatal; the process still terminates. The constructor registers it
    ''' on the current AppDomain.
    ''' </summary>
    <HandleProcessCorruptedStateExceptions()>
    Public Sub UnhandledExceptionHandler(sender As Object, args As UnhandledExceptionEventArgs)
        Dim ex As Exception = DirectCast(args.ExceptionObject, Exception)
        _log.Fatal("Unhandled exception, Terminating application!", ex)
    End Sub


    ''' <summary>
    ''' Order matters here: logging is set up first so every later step can log, and
    ''' InitializeComponent must run before any named control such as ctrlDotPlotViewPort or the
    ''' recent menus is touched. No workspace is created here, so the final GUIFileOpen call sees
    ''' _wsc as Nothing and disables all workspace controls until a file is loaded.
    ''' </summary>
    Public Sub New()
        CytoLog.InitializeLogging(Dirs.stdLoggingFilePath, Dirs.stdSettingsDirPath, "log4net.cc4.xml", "CytoClus4")
        CytoLog.LogAssemblyVersion(GetType(MainWindow).Assembly)
        ' Set before any data file is read, so it applies to every file loaded in this session.
        ChannelData.DO_NOT_CACHE_PULSE_SHAPES = True
        InitializeComponent()

        Dim GI As New Microsoft.VisualBasic.Devices.ComputerInfo
        _maxMemory = GI.TotalPhysicalMemory

        ' Find out the version number of the Product
        SetProductName()

        Dim windowTitle = Me._productName
        ' The local product name always ends in " - Alfa", so only a name read from a deployment
        ' manifest can match. CurrentDeployment is therefore available when the version is
        ' appended, which gives a title of the form "<product> - RC (<version>)".
        If windowTitle.EndsWith(" - DEV") OrElse windowTitle.EndsWith(" - RC") Then
            windowTitle = String.Format("{0} ({1})", windowTitle, System.Deployment.Application.ApplicationDeployment.CurrentDeployment.CurrentVersion.ToString())
        End If
        Me.Title = windowTitle

        ' copy old settings to the new settings directory, in case of updaate
        If My.Settings.CallUpgrade Then
            ' Upgrade copies the values kept by the previous settings store into the current one;
            ' clearing CallUpgrade keeps this from running again on later starts.
            My.Settings.Upgrade()
            My.Settings.CallUpgrade = False
        End If

        ' Tags every log line written from this thread as coming from the GUI.
        log4net.ThreadContext.Properties("Thread") = "Gui"

        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler

        _log.InfoFormat("Started Product: '{0}'", Me._productName)

        ' initialize recent items menues
        SetupMostRecentMenus()

        ' Create the BackgroundWorker to do the opening of files.
        _fileOpener.WorkerSupportsCancellation = True
        _fileOpener.WorkerReportsProgress = True

        ' Create directories if not existing.
        With My.Computer.FileSystem
            ' The documents root is created first, then each standard directory, because settings,
            ' workspace, IIF and set-list files are later written into them.
            If Not .DirectoryExists(.SpecialDirectories.MyDocuments + "\My SolraVik") Then .CreateDirectory(.SpecialDirectories.MyDocuments + "\My SolraVik")
            If Not .DirectoryExists(Dirs.stdDataDirPath) Then .CreateDirectory(Dirs.stdDataDirPath)
            If Not .DirectoryExists(Dirs.stdWorkspaceDirPath) Then .CreateDirectory(Dirs.stdWorkspaceDirPath)
            If Not .DirectoryExists(Dirs.stdIIFDirPath) Then .CreateDirectory(Dirs.stdIIFDirPath)
            If Not .DirectoryExists(Dirs.stdSettingsDirPath) Then .CreateDirectory(Dirs.stdSettingsDirPath)
            If Not .DirectoryExists(Dirs.stdSetListsDirPath) Then .CreateDirectory(Dirs.stdSetListsDirPath)
        End With

        ' Choose a default IIF folder if not yet assigned. Use exportfolder/IIF
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
            ' On the first run of a network deployment the export path is pointed into the
            ' documents folder and saved at once.
            If System.Deployment.Application.ApplicationDeployment.CurrentDeployment.IsFirstRun Then
                With My.Computer.FileSystem
                    My.Settings.lastExportPath = .SpecialDirectories.MyDocuments + "\My SolraVik\datafiles"
                    My.Settings.Save()
                End With
            End If

            _log.DebugFormat("My updatelocation is {0}", System.Deployment.Application.ApplicationDeployment.CurrentDeployment.UpdateLocation.AbsoluteUri)

            Try
                ' Inside Try, so any exception from the update check is logged and shown without
                ' stopping the window from being built.
                ApplicationUpdater.CheckUpdateAsync(ApplicationUpdater.Options.UserChoice, System.Deployment.Application.ApplicationDeployment.CurrentDeployment, _productName, System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed)
            Catch ex As Exception
                _log.Error("Checking for application updates.", ex)
                MessageBox.Show(ex.Message, "Check for Updates", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try

        End If

        ' when settings are nothing , a new setting file has to be created, which is done here.
        If My.Settings.lastFileOpenPath Is Nothing Then My.Settings.lastFileOpenPath = ""
        ' Every path setting is turned from Nothing into an empty string, so later code can pass
        ' it to string and path methods without a null check.
        If My.Settings.lastWorkspacePath Is Nothing Then My.Settings.lastWorkspacePath = ""
        If My.Settings.lastExportPath Is Nothing Then My.Settings.lastExportPath = ""
        If My.Settings.lastIIFPath Is Nothing Then My.Settings.lastIIFPath = ""
        If My.Settings.lastOpenedFile Is Nothing Then My.Settings.lastOpenedFile = ""
        If My.Settings.lastMachineSerNr Is Nothing Then My.Settings.lastMachineSerNr = ""
        If My.Settings.lastImageSavePath Is Nothing Then My.Settings.lastImageSavePath = ""
        If My.Settings.currentDBFilter Is Nothing Then My.Settings.currentDBFilter = ""
        ' Empty separators fall back to the current culture, e.g. "." for decimals and "," between
        ' values under en-US.
        If String.IsNullOrEmpty(My.Settings.CSV_decimalSeparator) Then My.Settings.CSV_decimalSeparator = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If String.IsNullOrEmpty(My.Settings.CSV_valueSeparator) Then My.Settings.CSV_valueSeparator = System.Threading.Thread.CurrentThread.CurrentCulture.TextInfo.ListSeparator

        ' Set colours in the sets list follow dot plot layout changes; see dotplotLayoutChanged.
        AddHandler ctrlDotPlotViewPort.LayoutSettingsChanged, AddressOf dotplotLayoutChanged
        GUIFileOpen()

    End Sub

    ''' <summary>
    ''' The work is queued at Background priority, so it runs after the window has rendered. The
    ''' layout snapshot therefore holds the docking layout as first shown, taken before any
    ''' workspace layout is applied.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Loaded
        Me.Dispatcher.BeginInvoke(Sub()
                                      ' Store the reset value of the layout
                                      Dim serializer = New XmlLayoutSerializer(_dockingManager)
                                      _resetLayout = New System.IO.MemoryStream()
                                      serializer.Serialize(_resetLayout)
                                      ' Rewound so that the first reader of the snapshot starts at
                                      ' its beginning.
                                      _resetLayout.Position = 0


                                      ' Load the workspace asynchronously
                                      resumeWorkspace(My.Settings.lastMachineSerNr)
                                      retrieveDataBaseRemoteSettings()
                                      _databaseView.Initialize(dbfoldersfile, dbcolumnsfile, dbtablefile)
                                      GUIFileOpen()
                                      ' Runs after the resume has started, so a file passed at
                                      ' activation goes through openFile, including its instrument
                                      ' check, like any other file.
                                      LoadStartDataFile()
                                  End Sub).Priority = System.Windows.Threading.DispatcherPriority.Background

        ' Setup the force garbagecollection and memory status fields

        _defaultProgressBrush = pbMemoryUSage.Foreground

        ' A DispatcherTimer ticks on the UI thread, so UpdateStatusBar can set control properties
        ' directly once a second.
        _statusUpdateTimer = New DispatcherTimer()
        _statusUpdateTimer.Interval = TimeSpan.FromSeconds(1)
        AddHandler _statusUpdateTimer.Tick, AddressOf UpdateStatusBar

        _statusUpdateTimer.Start()

    End Sub

    ''' <summary>
    ''' Divides the process's private memory by 1024 at most twice to pick the unit, e.g.
    ''' 3,221,225,472 bytes gives 3,145,728 KB, then 3,072 MB, then 3 GB. The bar shows the share of
    ''' total physical memory, capped at 100, and turns orange above 75 % and red above 95 %; e.g. 4
    ''' GB used of 16 GB is 25 % and keeps the default brush.
    ''' </summary>
    Private Sub UpdateStatusBar(sender As Object, e As EventArgs)
        ' Update memory usage
        Dim bytesUsed = System.Diagnostics.Process.GetCurrentProcess().PrivateMemorySize64
        Dim kbyteUsed = bytesUsed * 1.0 / 1024
        Dim unit = "KB"
        If kbyteUsed > 1024 Then
            kbyteUsed /= 1024
            unit = "MB"
        End If
        If kbyteUsed > 1024 Then
            kbyteUsed /= 1024
            unit = "GB"
        End If
        ' G4 keeps four significant digits, e.g. 1234.56 MB is shown as 1235 MB.
        tbMemoryUsage.Text = String.Format("Memory usage: {0:G4} {1}", kbyteUsed, unit)
        Dim percent = bytesUsed * 1.0 / _maxMemory
        pbMemoryUSage.Value = Math.Min(CInt(percent * 100), 100)
        If percent > 0.95 Then
            pbMemoryUSage.Foreground = Brushes.Red
        ElseIf percent > 0.75 Then
            pbMemoryUSage.Foreground = Brushes.Orange
        Else
            pbMemoryUSage.Foreground = _defaultProgressBrush
        End If
    End Sub

    ''' <summary>
    ''' Opens the first activation argument, which is how a file handed to the program at start
    ''' arrives. Errors are logged and shown instead of thrown, so startup carries on.
    ''' </summary>
    Private Sub LoadStartDataFile()
        _log.DebugFormat("LoadStartDataFile()")
        Try
            ' Each level can be Nothing when the program starts without arguments, so all three
            ' are checked before index 0 is read.
            If AppDomain.CurrentDomain.SetupInformation.ActivationArguments IsNot Nothing AndAlso AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData IsNot Nothing AndAlso AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData.Count >= 1 Then
                Dim file As String = AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData(0)
                openFile(file)
            End If
        Catch ex As Exception
            _log.Error("Could not open associated file!", ex)
            MessageBox.Show(ex.Message, "Error opening associated file!", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shutdown order: stop the file opener, store the layout and autoresume file of the current
    ''' workspace, then save the plot layout settings and the user settings. e.Cancel is never set,
    ''' so closing is never refused.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        _log.Debug("Starting program shutdown...")

        '---------------------------------------------------------------
        ' Handle the filewriting thread
        If Not _fileOpenerDone.WaitOne(0) Then
            _fileOpener.CancelAsync()
            If Not _fileOpenerDone.WaitOne(5000) Then
                _log.Error("File opener did not stop!")
            End If
        End If
        '---------------------------------------------------------------
        'save opened workspace and layout
        If _wsc IsNot Nothing Then
            ' The layout is stored before the autoresume file is written, the same order
            ' saveWorkSpace uses.
            _wsc.saveLayout(_dockingManager)
            _wsc.SaveAutoResume()
        End If

        '---------------------------------------------------------------
        ' Saving the settings to file.

        DotMDIItem.layoutSettings.Save()
        PulseMDIItem.layoutSettings.Save()
        HistMDIItem.layoutSettings.Save()

        My.Settings.Save()

        Me.Cursor = System.Windows.Input.Cursors.AppStarting

        Me.Cursor = System.Windows.Input.Cursors.Arrow

        _log.Info("Program ends.")
        isClosing = True
    End Sub

    ''' <summary>
    ''' set all GUI items according to the load action
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub GUIFileOpen()
        ' The loaded state needs both a workspace and at least one work file; anything else takes
        ' the Else branch, which disables the workspace controls. WorkFileClosed is wired to this
        ' method, so it also runs when files close.
        If _wsc IsNot Nothing AndAlso _wsc.NumberOfWorkfiles > 0 Then
            ' btnImportWorkspace doubles as a marker: this block enables it and only the Else
            ' branch disables it, so the block runs once per change from the empty to the loaded
            ' state and is skipped on later calls.
            If Not btnImportWorkspace.IsEnabled Then
                '------------------------------------------ file is loaded so settings to machine is possible
                tslMachineName.Visibility = Windows.Visibility.Visible
                tslMachineName.Content = String.Format("{0} - {1}", _wsc.Cytosettings.SerialNumber, _wsc.Cytosettings.name)
                tslMachineName.ToolTip = "Denotes the instrument used in this workspace"

                btnAddPlot.IsEnabled = True
                btnImportWorkspace.IsEnabled = True
                enableSaveButton()
                btnOtherPlot.IsEnabled = True
                btnOtherPlot.Foreground = New SolidColorBrush(Colors.Black)

                ' Instruments with curvature get the alignment and image-focus plot menu items;
                ' the others get them Hidden, which keeps their space in the menu.
                If _wsc.Cytosettings.hasCurvature Then
                    AddAlignmentDotplotToolStripMenuItem.Visibility = Windows.Visibility.Visible
                    SeperatorAllignmentPlotMenuItem.Visibility = Windows.Visibility.Visible
                    AddImageFocusMenuItem.Visibility = Windows.Visibility.Visible
                Else
                    AddAlignmentDotplotToolStripMenuItem.Visibility = Windows.Visibility.Hidden
                    SeperatorAllignmentPlotMenuItem.Visibility = Windows.Visibility.Hidden
                    AddImageFocusMenuItem.Visibility = Windows.Visibility.Hidden
                End If

                '------------------------------------------ file is loaded so reload workspace to retrieve the workspace range is possible
                NewWorkspaceToolStripMenuItem.IsEnabled = True
                OpenWorkspaceToolStripMenuItem.IsEnabled = True
                ' The recent-workspace menus are enabled only when the list has entries, as in
                ' SetupMostRecentWorkspace.
                If My.Settings.MostRecentWorkspaces.Count > 0 Then
                    menuRecentWorkspace.IsEnabled = True
                    btnmnuRecentWorkspaces.IsEnabled = True
                End If
                SaveWorkspaceToolStripMenuItem.IsEnabled = True
                SaveAsWorkspaceToolStripMenuItem.IsEnabled = True
                btnSaveAsWorkspace.IsEnabled = True
                btnSaveAsWorkspace.IsEnabled = True
                btnNewWorkspace.IsEnabled = True

                ' The GPS button follows the instrument's GPS flag, both for being enabled and for
                ' being visible.
                If _wsc.Cytosettings.enableGPS Then
                    btnShowGPS.IsEnabled = True
                    btnShowGPS.Visibility = Windows.Visibility.Visible
                Else
                    btnShowGPS.IsEnabled = False
                    btnShowGPS.Visibility = Windows.Visibility.Hidden
                End If

                ' The IIF button appears only for instruments with image and flow data; the
                ' property is set before Initialize receives the workspace.
                _setsList.ButtonIIFVisible = _wsc.Cytosettings.hasImageAndFlow
                _setsList.Initialize(_wsc)
            End If
            ' Runs on every call with files loaded, even when the block above is skipped, so the
            ' save button always follows _wsc.Changed.
            enableSaveButton()
        Else
            '------------------------------------------- there are no files loaded so machine settings are not possible
            btnImportWorkspace.IsEnabled = False
            btnSaveWorkspace.IsEnabled = False
            btnOtherPlot.IsEnabled = False
            btnOtherPlot.Foreground = New SolidColorBrush(Colors.LightGray)
            btnOtherPlot.Background = New SolidColorBrush(Colors.Transparent)

            btnAddPlot.IsEnabled = False
            btnShowGPS.IsEnabled = False
            '------------------------------------------ no file is loaded so the workspace items are disabled
            NewWorkspaceToolStripMenuItem.IsEnabled = False
            OpenWorkspaceToolStripMenuItem.IsEnabled = False
            menuRecentWorkspace.IsEnabled = False
            SaveWorkspaceToolStripMenuItem.IsEnabled = False
            SaveAsWorkspaceToolStripMenuItem.IsEnabled = False
            btnSaveAsWorkspace.IsEnabled = False
            btnSaveAsWorkspace.IsEnabled = False
            btnmnuRecentWorkspaces.IsEnabled = False
            btnNewWorkspace.IsEnabled = False

            _setsList.Disable()
            tslMachineName.Visibility = Windows.Visibility.Hidden

        End If

        ' Runs in both branches, so the database view is told the open files also when a workspace
        ' exists with none loaded.
        If _wsc IsNot Nothing Then
            _databaseView.setOpenedFiles(_wsc.getListOfFiles())
        End If
    End Sub

    ''' <summary>
    ''' Hides the default overflow arrow (made visible again when a chevron-arrow is added in dockmanager)
    ''' </summary>
    Private Sub ToolBar_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

        ' Template parts are looked up by name; when the template lacks one, FindName returns
        ' Nothing and that adjustment is skipped.
        Dim toolBarControl As ToolBar = TryCast(sender, ToolBar)
        Dim overflowGrid As FrameworkElement = TryCast(toolBarControl.Template.FindName("OverflowGrid", toolBarControl), FrameworkElement)
        If overflowGrid IsNot Nothing Then
            overflowGrid.Visibility = Windows.Visibility.Collapsed
        End If

        Dim mainPanelBorder As FrameworkElement = TryCast(toolBarControl.Template.FindName("MainPanelBorder", toolBarControl), FrameworkElement)
        If mainPanelBorder IsNot Nothing Then
            ' New Thickness() is zero on all sides, which removes the template's margin around the
            ' main panel.
            mainPanelBorder.Margin = New Thickness()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both recent lists from My.Settings; it runs at startup and after a settings reset.
    ''' </summary>
    Private Sub SetupMostRecentMenus()
        SetupMostRecentWorkspace()
        SetupMostRecentDatafile()
    End Sub

    ''' <summary>
    ''' Updates the most recent workspaces in the most recent workspace items
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")>
    Private Sub SetupMostRecentWorkspace()
        ' Both menus are cleared and refilled from the setting, so neither keeps old entries. Each
        ' menu gets its own MenuItem for every path, because a WPF element can have only one
        ' parent.
        menuRecentWorkspace.Items.Clear()
        btnmnuRecentWorkspaces.Items.Clear()

        ' The collection can be Nothing in a fresh settings store, so it is created before Count
        ' is read.
        If My.Settings.MostRecentWorkspaces Is Nothing Then
            My.Settings.MostRecentWorkspaces = New System.Collections.Specialized.StringCollection
        End If
        If My.Settings.MostRecentWorkspaces.Count = 0 Then
            menuRecentWorkspace.IsEnabled = False
            btnmnuRecentWorkspaces.IsEnabled = False
            Exit Sub
        Else
            menuRecentWorkspace.IsEnabled = True
            btnmnuRecentWorkspaces.IsEnabled = True
        End If


        For index As Integer = 0 To My.Settings.MostRecentWorkspaces.Count - 1
            ' The Tag keeps the full path for the click handler, while the header shows only the
            ' file name without extension, e.g. \data\run1.cmw appears as run1.
            Dim newItem = My.Settings.MostRecentWorkspaces.Item(index)
            'Writes each recent file on the list
            Dim newMenuItem = New System.Windows.Controls.MenuItem()
            newMenuItem.Tag = newItem
            newMenuItem.Header = System.IO.Path.GetFileNameWithoutExtension(newItem)
            AddHandler newMenuItem.Click, AddressOf mostRecentWorkspaceItemClick_handle
            menuRecentWorkspace.Items.Add(newMenuItem)

            Dim newMenuItem2 = New System.Windows.Controls.MenuItem()
            newMenuItem2.Tag = newItem
            newMenuItem2.Header = System.IO.Path.GetFileNameWithoutExtension(newItem)
            AddHandler newMenuItem2.Click, AddressOf mostRecentWorkspaceItemClick_handle
            btnmnuRecentWorkspaces.Items.Add(newMenuItem2)
        Next
    End Sub

    ''' <summary>
    ''' Moves f to the end of the list, the newest position, then drops entries from index 0 while
    ''' 15 or more remain, so at most 14 are kept; e.g. adding a new path to 14 entries makes 15 and
    ''' the oldest is removed. Contains and Remove compare strings exactly, so paths that differ
    ''' only in case are separate entries.
    ''' </summary>
    Private Sub addMostRecentWorkspace(f As String)
        menuRecentWorkspace.IsEnabled = True
        btnmnuRecentWorkspaces.IsEnabled = True

        If My.Settings.MostRecentWorkspaces.Contains(f) Then
            My.Settings.MostRecentWorkspaces.Remove(f)
        End If
        My.Settings.MostRecentWorkspaces.Add(f)
        While (My.Settings.MostRecentWorkspaces.Count >= 15)
            My.Settings.MostRecentWorkspaces.RemoveAt(0)
        End While
        SetupMostRecentWorkspace()
    End Sub
    ''' <summary>
    ''' Opens the submenu as soon as the pointer moves over the item, without a click.
    ''' </summary>
    Private Sub MenuItem_MouseMove(sender As System.Windows.Controls.MenuItem, e As System.Windows.Input.MouseEventArgs)
        sender.IsSubmenuOpen = True
    End Sub
    ''' <summary>
    ''' The menus are rebuilt only when a path was actually removed.
    ''' </summary>
    Private Sub removeMostRecentWorkspace(f As String)
        If My.Settings.MostRecentWorkspaces.Contains(f) Then
            My.Settings.MostRecentWorkspaces.Remove(f)
            SetupMostRecentWorkspace()
        End If
    End Sub

    ''' <summary>
    ''' The path comes from the item's Tag. A path whose file no longer exists is reported and
    ''' dropped from the recent list instead of being opened.
    ''' </summary>
    Private Sub mostRecentWorkspaceItemClick_handle(sndr As Object, e As RoutedEventArgs)
        Dim m As System.Windows.Controls.MenuItem = DirectCast(sndr, MenuItem)

        Dim f As String = CType(m.Tag, String)
        If My.Computer.FileSystem.FileExists(f) Then
            openWorkspaceFromPath(f)
        Else
            MsgBox("This workspace does not seem to exist anymore!", MsgBoxStyle.Exclamation, "File not found")
            removeMostRecentWorkspace(f)
        End If
    End Sub

    ''' <summary>
    ''' Updates the most recent filelist in the most recent filelist items
    ''' </summary>
    <CodeAnalysis.SuppressMessage("Microsoft.Reliability", "CA2000:Dispose objects before losing scope")>
    Private Sub SetupMostRecentDatafile()
        ' Same scheme as SetupMostRecentWorkspace, for the data files that openFile records.
        menuRecentDataFile.Items.Clear()
        btnmnuRecentFiles.Items.Clear()

        If My.Settings.MostRecentDatafiles Is Nothing Then
            My.Settings.MostRecentDatafiles = New System.Collections.Specialized.StringCollection
        End If
        If My.Settings.MostRecentDatafiles.Count = 0 Then
            menuRecentDataFile.IsEnabled = False
            btnmnuRecentFiles.IsEnabled = False
            Exit Sub
        Else
            menuRecentDataFile.IsEnabled = True
        End If

        For index As Integer = 0 To My.Settings.MostRecentDatafiles.Count - 1
            Dim newItem = My.Settings.MostRecentDatafiles.Item(index)
            'Writes each recent file on the list
            Dim newMenuItem = New System.Windows.Controls.MenuItem()
            newMenuItem.Tag = newItem
            newMenuItem.Header = System.IO.Path.GetFileNameWithoutExtension(newItem)
            AddHandler newMenuItem.Click, AddressOf mostRecentDatafileItemClick_handle
            menuRecentDataFile.Items.Add(newMenuItem)

            Dim newMenuItem2 = New System.Windows.Controls.MenuItem()
            newMenuItem2.Tag = newItem
            newMenuItem2.Header = System.IO.Path.GetFileNameWithoutExtension(newItem)
            AddHandler newMenuItem2.Click, AddressOf mostRecentDatafileItemClick_handle
            btnmnuRecentFiles.Items.Add(newMenuItem2)
        Next
    End Sub

    ''' <summary>
    ''' Called by openFile once a file is loaded or found already open, with the same move-to-end
    ''' and 14-entry trimming as addMostRecentWorkspace.
    ''' </summary>
    Private Sub addMostRecentDatafile(f As String)
        menuRecentDataFile.IsEnabled = True
        btnmnuRecentFiles.IsEnabled = True

        If My.Settings.MostRecentDatafiles.Contains(f) Then
            My.Settings.MostRecentDatafiles.Remove(f)
        End If
        My.Settings.MostRecentDatafiles.Add(f)
        While (My.Settings.MostRecentDatafiles.Count >= 15)
            My.Settings.MostRecentDatafiles.RemoveAt(0)
        End While
        SetupMostRecentDatafile()
    End Sub

    Private Sub removeMostRecentDatafile(f As String)
        If My.Settings.MostRecentDatafiles.Contains(f) Then
            My.Settings.MostRecentDatafiles.Remove(f)
            SetupMostRecentDatafile()
        End If
    End Sub

    ''' <summary>
    ''' As with workspaces, a data file that has gone missing is reported and removed from the
    ''' recent list.
    ''' </summary>
    Private Sub mostRecentDatafileItemClick_handle(sndr As Object, e As RoutedEventArgs)
        Dim m As System.Windows.Controls.MenuItem = DirectCast(sndr, MenuItem)

        Dim f As String = CType(m.Tag, String)
        If My.Computer.FileSystem.FileExists(f) Then
            openFile(f)
        Else
            MsgBox("This Datafile does not seem to exist anymore!", MsgBoxStyle.Exclamation, "File not found")
            removeMostRecentDatafile(f)
        End If
    End Sub

    ' Find out the version number of the Product
    Private Sub SetProductName()
        ' A network-deployed build takes its product name from its deployment manifest; a local
        ' build uses the resource assembly name plus " - Alfa".
        If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
            Using d As New IO.MemoryStream(AppDomain.CurrentDomain.ActivationContext.DeploymentManifestBytes)

                ' The manifest bytes are wrapped in a stream for ManifestReader; Using disposes
                ' the stream once Product has been read.
                Dim manifest As Microsoft.Build.Tasks.Deployment.ManifestUtilities.DeployManifest = Microsoft.Build.Tasks.Deployment.ManifestUtilities.ManifestReader.ReadManifest("Deployment", d, True)
                _productName = manifest.Product
            End Using
        Else
            _productName = ProductName() + " - Alfa"


        End If
    End Sub

    Public Shared Function ProductName() As String
        ' The ?. operator yields Nothing when ResourceAssembly has not been set.
        Return System.Windows.Application.ResourceAssembly?.GetName().Name
    End Function

    ''' <summary>
    ''' Each help item opens a PDF through UFile.DisplayDataPdf; a failure is logged and shown to
    ''' the user instead of propagating.
    ''' </summary>
    Private Sub helpDataExport_Click(sender As Object, e As EventArgs) Handles helpDataExport.Click
        Try
            UFile.DisplayDataPdf("DataExport.pdf")
        Catch ex As Exception
            Dim msg = String.Format("Could not display help file: {0}", ex.Message)
            _log.Error(msg, ex)
            MessageBox.Show(msg, "Could not display help file", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as helpDataExport_Click, for the parameter equations.
    ''' </summary>
    Private Sub helpParameterCalculations_Click(sender As Object, e As EventArgs) Handles helpParameterCalculations.Click
        Try
            UFile.DisplayDataPdf("CytoClusEquations.pdf")
        Catch ex As Exception
            Dim msg = String.Format("Could not display help file: {0}", ex.Message)
            _log.Error(msg, ex)
            MessageBox.Show(msg, "Could not display help file", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as helpDataExport_Click.
    ''' </summary>
    Private Sub helpMoreInFocus_Click(sender As Object, e As EventArgs) Handles helpMoreInFocus.Click
        Try
            UFile.DisplayDataPdf("MoreInFocus.pdf")
        Catch ex As Exception
            Dim msg = String.Format("Could not display help file: {0}", ex.Message)
            _log.Error(msg, ex)
            MessageBox.Show(msg, "Could not display help file", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Handles both the menu item and the toolbar button.
    ''' </summary>
    Private Sub tsmnOpenFile_Click(sender As Object, e As EventArgs) Handles tsmnOpenFile.Click, btnOpenFile.Click
        Dim dlg As New Microsoft.Win32.OpenFileDialog
        dlg.Filter = "Solravik datafiles (*.cyz) | *.cyz"
        ' Exceptions from the saved paths, e.g. Path.GetDirectoryName on an empty lastOpenedFile,
        ' are swallowed, and the dialog then keeps its own default directory.
        Try
            ' The initial directory falls back from the last open folder to the folder of the last
            ' opened file, and then to the standard data directory.
            If My.Computer.FileSystem.DirectoryExists(My.Settings.lastFileOpenPath) Then
                dlg.InitialDirectory = My.Settings.lastFileOpenPath
            ElseIf My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(My.Settings.lastOpenedFile)) Then
                dlg.InitialDirectory = IO.Path.GetDirectoryName(My.Settings.lastOpenedFile)
            Else
                dlg.InitialDirectory = Dirs.stdDataDirPath
            End If
        Catch ex As Exception

        End Try
        ' ShowDialog returns a nullable Boolean and only True opens the file; the chosen folder is
        ' remembered before opening starts.
        If dlg.ShowDialog Then
            My.Settings.lastFileOpenPath = IO.Path.GetDirectoryName(dlg.FileName)
            openFile(dlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the caller must not open the file: either it is already in the workspace,
    ''' and its tab is selected, or another call is already opening it. Otherwise the path is
    ''' recorded and False returned, and the caller must later call RegisterOpened. Finally raises
    ''' the FileOpeningActive change on every exit path.
    ''' </summary>
    Public Function RegisterOpening(filename As String) As Boolean
        Try
            If _wsc IsNot Nothing AndAlso _wsc.fileExists(filename) Then
                _wsc.fileSelectTab(filename)
                Beep()
                Return True
            End If
            ' The check and the add happen under one lock, so two callers with the same path
            ' cannot both get False.
            SyncLock _currentlyOpening
                If _currentlyOpening.Contains(filename) Then
                    Beep()
                    Return True
                End If
                _currentlyOpening.Add(filename)
                Return False
            End SyncLock
        Finally
            DispatchPropertyChanged("FileOpeningActive")
        End Try
    End Function

    ''' <summary>
    ''' True while any path is registered; bindings see changes through the PropertyChanged events
    ''' raised by RegisterOpening and RegisterOpened.
    ''' </summary>
    Public ReadOnly Property FileOpeningActive As Boolean
        Get
            SyncLock _currentlyOpening
                Return _currentlyOpening.Count > 0
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Removing a path that is not registered changes nothing, but the notification is raised
    ''' either way.
    ''' </summary>
    Public Sub RegisterOpened(filename As String)
        SyncLock _currentlyOpening
            If _currentlyOpening.Contains(filename) Then
                _currentlyOpening.Remove(filename)
            End If
        End SyncLock
        DispatchPropertyChanged("FileOpeningActive")
    End Sub

    ''' <summary>
    ''' As an Async Sub, it hands control back to the caller at its first Await, so several calls,
    ''' e.g. from clearWorkspace, can overlap. The steps are: register, autosave, optionally close
    ''' other files, show the tab, load the data file, match it to the workspace's instrument, load
    ''' it into the workspace, then update the recent list, controls and the opening registry. If
    ''' cts is cancelled, whether during loading or by a check below, the work file is closed
    ''' instead of added.
    ''' </summary>
    Public Async Sub openFile(filename As String)
        If RegisterOpening(filename) Then
            Return
        End If

        ' The autoresume file is written without a prompt before anything changes.
        saveWorkSpace(False)
        ' In single-file mode the new file replaces every open one.
        If My.Settings.fileSingleFileOpen Then
            CloseAllOpenFiles()
        End If

        Dim wf = New WorkFile(filename)
        wf.initGUI()
        ' The tab is shown before loading starts, so the user sees the file while it loads.
        _tabLayoutDocumentPane.Children.Add(wf.GUITab.LayoutDoc)
        wf.GUITab.SelectTab()

        Dim cts = New System.Threading.CancellationTokenSource()
        Dim fileAlreadyOpen As Boolean = False
        ' ConfigureAwait(True) resumes on the UI thread, which the control and workspace calls
        ' after it need.
        Await wf.loadFileAsync(cts).ConfigureAwait(True)

        If Not cts.IsCancellationRequested Then
            ' With no workspace yet, one is built around this file and connected; its instrument
            ' then becomes the reference for later files.
            If _wsc Is Nothing Then
                createNewWorkspaceAsync(wf)
            ElseIf _wsc.Cytosettings.SerialNumber <> wf.Datafile.CytoSettings.SerialNumber Then
                If MsgBox("This datafile is from a different instrument, proceeding will load the workspace last used with this instrument", MsgBoxStyle.OkCancel, "Different instrument") = MsgBoxResult.Ok Then
                    closeWorkspace()
                    ' If no autoresume file exists for that serial number, resumeWorkspace leaves
                    ' _wsc as Nothing and a new workspace is built from this file below.
                    resumeWorkspace(wf.Datafile.CytoSettings.SerialNumber)
                    If _wsc Is Nothing Then
                        createNewWorkspaceAsync(wf)
                    ElseIf _wsc.fileExists(filename) Then
                        fileAlreadyOpen = True
                        cts.Cancel()
                    Else
                        _tabLayoutDocumentPane.Children.Add(wf.GUITab.LayoutDoc)
                        wf.GUITab.SelectTab()
                    End If
                Else
                    cts.Cancel()
                End If
            End If

            If Not cts.IsCancellationRequested Then
                ' In a simulator workspace the channel names must match position by position. The
                ' loop runs over the workspace's channel count and stops at the first difference,
                ' e.g. names A, B, C against A, X, C cancel at index 1.
                If _wsc.Cytosettings.isSimulator Then
                    For i As Integer = 0 To _wsc.Cytosettings.ChannelList.Count - 1
                        If wf.Datafile.CytoSettings.ChannelList(i).ChannelInfo.name <> _wsc.Cytosettings.ChannelList(i).ChannelInfo.name Then
                            cts.Cancel()
                            MsgBox("Different simulator datafile than current workspace. Delete the sim workspace and restart CC4 before continuing.")
                            Exit For
                        End If
                    Next
                End If
                ' Reached only when nothing has cancelled; once this finishes, the file is handed
                ' to _wsc.loadFile below.
                Await wf.LoadWorkFileAsync(_wsc)
            End If
        End If

        If cts.IsCancellationRequested Then
            wf.closeMe()
        Else
            _wsc.loadFile(wf)
        End If

        ' And binds tighter than Or, so this reads: not cancelled, or cancelled only because the
        ' file was already open. In both cases _wsc is set, as the serial number read needs.
        If Not cts.IsCancellationRequested Or fileAlreadyOpen And cts.IsCancellationRequested Then
            My.Settings.lastOpenedFile = filename
            My.Settings.lastMachineSerNr = _wsc.Cytosettings.SerialNumber
            My.Settings.Save()
            addMostRecentDatafile(My.Settings.lastOpenedFile)
        End If
        ' Controls are refreshed and the path is unregistered on every outcome, including a
        ' refused instrument switch.
        GUIFileOpen()
        RegisterOpened(wf.FileName)
    End Sub

    ''' <summary>
    ''' Loads the autoresume file saved for this serial number, if there is one. If that file fails
    ''' to load, the user is told, the file is deleted and the application shuts down, so the next
    ''' start does not meet the same file.
    ''' </summary>
    Private Async Sub resumeWorkspace(serNr As String)
        Dim file As String = checkAutoresumeFileExists(serNr)
        If Not String.IsNullOrEmpty(file) Then
            Try
                Await loadWorkspaceAsync(SolraVik.Serializing.Serializing.loadFromFile(Of WorkspaceController)(file))
            Catch ex As Exception
                _log.Error("Error loading workspace", ex)
                MsgBox("An error occured while loading the workspace: " & ex.Message & Environment.NewLine & Environment.NewLine & "Restarting CytoClus now!", MsgBoxStyle.Exclamation, "Error while resuming workspace")
                IO.File.Delete(file)
                DummyMicrosoft.Shell.SingleInstance(Of App).Cleanup()
                System.Windows.Application.Current.Shutdown()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deserialises first and changes nothing if that fails, apart from dropping the path from the
    ''' recent list. A workspace is accepted only when its channel visualisation mode equals the
    ''' ChannelViz setting; the enum is compared as an integer.
    ''' </summary>
    Private Async Sub openWorkspaceFromPath(filename As String)
        Dim w As WorkspaceController = Nothing
        Try
            w = SolraVik.Serializing.Serializing.loadFromFile(Of WorkspaceController)(filename)
        Catch ex As Exception
            removeMostRecentWorkspace(filename)
            MsgBox("Something went wrong while opening this workspace: " & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Workspace did not open")
            Exit Sub
        End Try

        If CInt(w.Cytosettings.getChannelVisualisationMode) <> My.Settings.ChannelViz Then
            MsgBox("Currently, the visualization mode is set to <" & w.Cytosettings.getChannelVisualisationMode.ToString() & ">, while the workspace is made with mode <" & CType(My.Settings.ChannelViz, SolraVik.CytoSettings.ChannelAccessMode).ToString() & ">. To load this workspace, change the visualization mode accordingly in the CytoClus preferences.", MsgBoxStyle.Exclamation, "Workspace did not open")
            Exit Sub
        End If

        ' Recording the source path makes a later Save write back to this file instead of asking
        ' for a name.
        w.LastSavedAs = filename
        ' The opened workspace replaces the current one, as a new or resumed workspace does.
        saveWorkSpace(True)
        ' The old controller is closed, and its handlers detached, before the new one is loaded
        ' and connected.
        closeWorkspace()
        Await loadWorkspaceAsync(w)
        addMostRecentWorkspace(filename)
        GUIFileOpen()
    End Sub

    ''' <summary>
    ''' Imports a workspace in an older format into a new controller. The button is enabled only
    ''' while files are loaded, so _wsc is set here. .cws files are deserialised directly, with a
    ''' case-sensitive extension test, and .xml files go through CC3WorkspaceReader against the data
    ''' file of the active work file.
    ''' </summary>
    Private Async Sub importWorkspace() Handles btnImportWorkspace.Click
        Dim dlg As New Microsoft.Win32.OpenFileDialog
        If _wsc.LastSavedAs = "" OrElse Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(_wsc.LastSavedAs)) Then
            dlg.InitialDirectory = Dirs.stdWorkspaceDirPath
        Else
            dlg.InitialDirectory = IO.Path.GetDirectoryName(_wsc.LastSavedAs)
        End If
        dlg.Filter = "CytoClus 4 old beta workspace files (*.cws)|*.cws|CytoClus 3 workspace files (*.xml)|*.xml"

        If dlg.ShowDialog Then
            Dim fi As New IO.FileInfo(dlg.FileName)
            Dim ws As SolraVik.Data.Analysis.Workspace = Nothing
            If fi.Extension = ".cws" Then
                ws = SolraVik.Serializing.Serializing.loadFromFile(Of SolraVik.Data.Analysis.Workspace)(dlg.FileName)
            ElseIf String.Equals(fi.Extension, ".xml", StringComparison.OrdinalIgnoreCase) Then
                ws = New SolraVik.Data.Analysis.CC3WorkspaceReader(dlg.FileName, _wsc.getActiveWorkFile().Datafile).Workspace
            End If

            If CInt(ws.visualisationMode) <> My.Settings.ChannelViz Then
                MsgBox("Currently, the visualization mode is set to <" & ws.visualisationMode.ToString() & ">, while the workspace is made with mode <" & CType(My.Settings.ChannelViz, SolraVik.CytoSettings.ChannelAccessMode).ToString() & ">. To load this workspace, change the visualization mode accordingly in the CytoClus preferences.", MsgBoxStyle.Exclamation, "Workspace did not open")
                Exit Sub
            End If

            ' clearWorkspace replaces _wsc with a fresh controller and reopens the current files
            ' into it; that fresh controller is the one combined with the imported workspace on
            ' the next line.
            clearWorkspace()
            Dim w = New WorkspaceController(_wsc, ws)
            Await loadWorkspaceAsync(w)
            GUIFileOpen()
        End If
    End Sub


    ''' <summary>
    ''' Does nothing when no workspace exists.
    ''' </summary>
    Private Sub CloseAllOpenFiles()
        If _wsc IsNot Nothing Then
            _wsc.CloseAllFiles()
        End If
    End Sub

    ''' <summary>
    ''' Builds the red warning label from the particle reducer and override settings and hides it
    ''' when neither applies; e.g. a limit of 100000 with an override gives "Particle limit: 100,000
    ''' particles! | OVERRIDE" under en-US. The tooltip always ends with the note about preferences,
    ''' even while the label is hidden.
    ''' </summary>
    Private Sub initStatusBar()
        Dim text = ""
        Dim toolTipText = ""

        If My.Settings.EnableParticleReducer Then

            text = String.Format("Particle limit: {0:N0} particles!", My.Settings.ParticleReducerAmount)
            toolTipText = String.Format("A random subset of {0:N0} particles is loaded if the file contains more particles.", My.Settings.ParticleReducerAmount)
        End If

        If My.Settings.EnableOverrideBeamwidth Or My.Settings.EnableOverrideCorespeed Then
            If text <> "" Then
                text = text + " | "
                toolTipText = toolTipText + vbNewLine
            End If
            text = text + "OVERRIDE"
            toolTipText = toolTipText + "An override is enabled. "
        End If

        toolTipText = toolTipText + vbNewLine + "This setting can be changed in the preferences."

        ToolStripStatusLabelWarning.Foreground = Brushes.Red
        ToolStripStatusLabelWarning.Visibility = If(
            String.IsNullOrEmpty(text),
            Visibility.Hidden,
            Visibility.Visible)
        ToolStripStatusLabelWarning.Content = text
        ToolStripStatusLabelWarning.ToolTip = toolTipText
    End Sub

    ' Create a new workspace when no file is loaded
    Private Sub createNewWorkspaceAsync(wf As WorkFile)
        ' Runs synchronously despite its name: it builds a controller around the given work file
        ' and connects it at once.
        Dim w = New WorkspaceController(wf)

        connectWorkspace(w)
    End Sub

    ''' <summary>
    ''' The serial number is read before closeWorkspace sets _wsc to Nothing. The autoresume file is
    ''' written without a prompt and then read back by resumeWorkspace.
    ''' </summary>
    Private Sub reloadWorkspace()
        Dim serNr = _wsc.Cytosettings.SerialNumber
        saveWorkSpace(False)
        closeWorkspace()
        resumeWorkspace(serNr)
        GUIFileOpen()

    End Sub

    ''' <summary>
    ''' Double-clicking a file in the database view opens it like any other file.
    ''' </summary>
    Private Sub databaseClicked(path As String) Handles _databaseView.fileDoubleClicked
        openFile(path)
    End Sub

    ''' <summary>
    ''' Shows the preferences on the given page and applies what the dialog reports. A workspace
    ''' clear takes precedence, and reload and layout reset are looked at only when no clear was
    ''' asked for. Every workspace action needs _wsc, while the settings, database column and remote
    ''' server changes apply without one. Any exception is logged and shown.
    ''' </summary>
    Private Sub DisplayPreferences(focusPage As PreferencesTabPages_t)
        Try
            Dim dlg As New dlgPreferences(focusPage, PulseMDIItem.layoutSettings, DotMDIItem.layoutSettings, _productName, _databaseView.SourceFolders, _wsc)
            ' The dialog raises resetDBfolders when its folder list has to be stored again.
            AddHandler dlg.resetDBfolders, AddressOf resetDBfolders
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If dlg.DialogResult_clearWorkspace And _wsc IsNot Nothing Then
                    clearWorkspace()
                Else
                    If dlg.DialogResult_needsFileReload And _wsc IsNot Nothing Then
                        reloadWorkspace()
                    End If
                    If dlg.DialogResult_needsLayoutReset And _wsc IsNot Nothing Then
                        ' The layout snapshot taken at startup is passed to SaveAutoResume before
                        ' the reload.
                        _wsc.SaveAutoResume(_resetLayout)
                        reloadWorkspace()
                    End If
                End If

                If dlg.DialogResult_needsSettingsReset Then
                    ' Reset restores the default settings, so the recent menus are rebuilt; the
                    ' setup methods create the lists again if they come back as Nothing.
                    My.Settings.Reset()
                    SetupMostRecentMenus()
                End If
                If dlg.DialogResult_needsDBReset Then
                    ' The saved column layout is deleted before loadLayout, so the database view
                    ' finds no saved file to read.
                    If My.Computer.FileSystem.FileExists(dbcolumnsfile) Then My.Computer.FileSystem.DeleteFile(dbcolumnsfile)
                    _databaseView.loadLayout(dbcolumnsfile)
                End If
                If dlg.InvalidateAllCroppedImages AndAlso _wsc IsNot Nothing Then
                    _wsc.InvalidateAllCroppedImages()
                End If

                ' The remote server settings are applied again after every accepted dialog.
                retrieveDataBaseRemoteSettings()

            End If
        Catch ex As Exception
            _log.Error("Exception in Settings dialog!", ex)
            MessageBox.Show(String.Format("Error in settings dialog:'{0}'", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' The preferences changed the database folders: store them, and let the database view rescan.
    ''' </summary>
    Private Sub resetDBfolders()
        ' The folder list is written to its file and then the database view reloads from it.
        Serializing.SaveToFile(dbfoldersfile, _databaseView.SourceFolders)
        _databaseView.SourceFolders.reload()
    End Sub

    Private Sub DbViewSelectFolderHandler() Handles _databaseView.DbViewSelectFolders
        DisplayPreferences(PreferencesTabPages_t.Folders)
    End Sub

    Private Sub btnPreferences_Click(sender As Object, e As EventArgs) Handles btnShowPrefs.Click
        DisplayPreferences(PreferencesTabPages_t.FileHandling)
    End Sub

    Private Sub retrieveDataBaseRemoteSettings()
        ' Copies the remote server address, mode, bandwidth and user name from the settings into
        ' the database view; the stored mode integer is cast to SolraVik.Remote.Mode.
        _databaseView.RemoteServerAddress = My.Settings.RemoteServerAddress
        _databaseView.RemoteMode = CType(My.Settings.RemoteServerMode, SolraVik.Remote.Mode)
        _databaseView.RemoteClient.Remotesettings.BandWidth = My.Settings.RemoteServerBandwidth
        _databaseView.RemoteClient.Remotesettings.SerNr = My.Settings.RemoteUsername

    End Sub

    Private Sub btnShowGPS_Click(sender As Object, e As EventArgs) Handles btnShowGPS.Click
        '---------------------------------------------------------------
        ' Show the GPS map
        _wsc.addGPSPlot()

    End Sub

    ''' <summary>
    ''' Checks in order: export settings exist, a workspace is open, the selected files have been
    ''' processed and come from one instrument, and at least one is selected. The dialog offers the
    ''' workspace's channels and sets. An interactive run uses a queued exporter in a non-modal
    ''' dialog owned by this window; otherwise a batch exporter runs behind a modal progress dialog.
    ''' </summary>
    Private Sub exportFilesFromDatabase() Handles _databaseView.exportFilesClicked
        If My.Settings.ExportSettings Is Nothing Then My.Settings.ExportSettings = New MeasurementSettings.ExportSettings()
        If _wsc Is Nothing Then
            ' The export dialog offers the channels and sets of the open data file.
            MsgBox("Please open a data file of the instrument first.", MsgBoxStyle.Exclamation, "No data file open")
            Return
        End If

        Dim s = _wsc.SelectedSet

        Dim result As ctrlCytoDB.checkFileResult = _databaseView.checkSelectedFilesFromSameInstrument(_wsc)
        If result = ctrlCytoDB.checkFileResult.FilesNotLoaded Then
            MsgBox("One or more of the selected files have not been processed yet by the database. Please wait untill all files are processed, and try again")
        ElseIf result = ctrlCytoDB.checkFileResult.FilesDifferent Then
            MsgBox("Files from different instruments are selected. Processing files from different instruments in one batch is not supported.")
        Else
            If _databaseView.SelectedFiles.Count = 0 Then
                MsgBox("Please select files in the database list first.", MsgBoxStyle.Exclamation, "No files selected")
            Else
                Dim dlg As SolraVik.GUI.dlgDBExportNew = New SolraVik.GUI.dlgDBExportNew(My.Settings.ExportSettings,
                                                               _wsc.Cytosettings.ChannelList,
                                                               _databaseView.SelectedFiles.Count,
                                                               _wsc.Sets, _wsc.Cytosettings, My.Settings.ExportDialogVisibleTab, My.Settings.CSV_valueSeparator, My.Settings.CSV_decimalSeparator,
                                                               My.Settings.ExportSettingsFile, True)
                If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The visible tab and the settings file are kept for the next export.
                    My.Settings.ExportDialogVisibleTab = dlg.TabVisible
                    My.Settings.ExportSettingsFile = dlg.SettingsFile
                    My.Settings.Save()
                    '---------------------------------------------------------------
                    ' Export or store the current selection of files in the database
                    If dlg.RunInteractive Then
                        Dim mExport = New QueuedDataExporter(dlg.ExportSettings, My.Settings.MaxParallelExport)
                        Dim iExport = New InterActiveExporter(mExport, _databaseView.SelectedFiles, _wsc, Me)
                        Dim dlgIExport = New dlgInteractiveExport(iExport)
                        dlgIExport.Owner = Me
                        dlgIExport.Show()
                    Else
                        Dim Export = New MultipleCyzFileExporter(dlg.ExportSettings, My.Settings.MaxParallelExport)
                        ' The progress dialog opens only while the exporter reports less than full
                        ' progress.
                        If Export.Progress < 1 Then
                            Dim ex As New dlgExportingProgress(Export)
                            ex.start(_databaseView.SelectedFiles(), _wsc.Sets)
                            ex.ShowDialog()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets a folder from the user using a folderdialog
    ''' </summary>
    ''' <param name="description">Description visible in the dialog</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFolderFromUser(ByVal description As String, ByVal startPath As String) As String
        ' Returns an empty string when the user cancels; startPath preselects a folder below the
        ' desktop root.
        Dim folder As String = ""
        Dim path = New System.Windows.Forms.FolderBrowserDialog
        path.Description = description
        path.RootFolder = System.Environment.SpecialFolder.Desktop
        path.SelectedPath = startPath
        path.ShowNewFolderButton = True
        If (path.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            folder = path.SelectedPath
        End If
        Return folder
    End Function

    ''' <summary>
    ''' Both the menu item and the toolbar button open the preferences on the folders page.
    ''' </summary>
    Private Sub tsmnSourceFolder_Click(sender As Object, e As EventArgs) Handles tsmnSourceFolder.Click, btnChooseDBSourceFolders.Click
        DisplayPreferences(PreferencesTabPages_t.Folders)
    End Sub

    ''' <summary>
    ''' Needs a loaded work file for the preview. The wait cursor covers the building of the dialog,
    ''' and Finally disposes the dialog whether or not a plot was added.
    ''' </summary>
    Private Sub btnAddPlot_Click(sender As Object, e As EventArgs) Handles btnAddPlot.Click
        Dim dlg As dlgAddPlot = Nothing
        Try
            If _wsc.getActiveWorkFile() Is Nothing Then
                MessageBox.Show("Please wait untill at least one file has finished loading before adding a plot.  This is required to show a preview.", "Cannot Add Plot", MessageBoxButton.OK, MessageBoxImage.Error)
            Else

                '------------------------------------------- Show the add dotplot dialog
                '------------------------------------------- Show preview and save settings button

                ' 20160121: added as test. It will not look good but at least the program stays responsive
                Cursor = Cursors.Wait
                dlg = New dlgAddPlot(_wsc)
                Cursor = Cursors.Arrow

                If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Dim newdef As PlotSettings.DotPlotDefinition = dlg.DotplotViewportDefinition
                    addNewPlot(newdef)
                End If
            End If
        Finally
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as btnAddPlot_Click, for histograms; the drop-down of other plot types is
    ''' closed first.
    ''' </summary>
    Private Sub AddHistogramToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddHistogramToolStripMenuItem.Click

        Dim dlg As dlgAddHist = Nothing
        Try
            If _wsc.getActiveWorkFile Is Nothing Then
                MessageBox.Show("Please wait untill at least one file has finished loading before adding a histogram. This is required to show a preview.", "Cannot Add Histogram", MessageBoxButton.OK, MessageBoxImage.Error)
            Else

                btnOtherPlot.IsOpen = False
                ' 20160121: added as test. It will not look good but at least the program stays responsive
                Cursor = Cursors.Wait
                dlg = New dlgAddHist(_wsc)
                Cursor = Cursors.Arrow
                If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    addNewHistogram(dlg.Definition)
                End If
            End If
        Finally
            If dlg IsNot Nothing Then
                dlg.Dispose()
            End If
        End Try
    End Sub

    Private Sub Add3DPlotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Add3DPlotToolStripMenuItem.Click
        btnOtherPlot.IsOpen = False
        add3dPlot()
    End Sub

    Private Sub AlignAllWindowsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        _wsc.rearrangeSelected()
    End Sub

    Private Sub imageProcessedMessage(ByVal imageIndex As Integer)
        _log.Debug(String.Format("Image of ImagedParticle {0} processed", imageIndex))
    End Sub


    ''' <summary>
    ''' Points the sets list at the current workspace.
    ''' </summary>
    Private Sub reInstantiateGUI()

        '************************************* Setup the Sets
        _setsList.ChangeWorkspace(_wsc)

    End Sub


    Private Function checkAutoresumeFileExists(serNr As String) As String
        ' The autoresume path is the workspace directory plus "autoresume_" and the serial number,
        ' with no extension. Nothing is returned when the file is absent, which resumeWorkspace
        ' treats as nothing to resume.
        Dim file As String = Dirs.stdWorkspaceDirPath + "autoresume_" & serNr

        If My.Computer.FileSystem.FileExists(file) Then
            Return file
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Save falls back to Save As when LastSavedAs does not name an existing file, which includes a
    ''' workspace never saved under a name. The layout is stored first in either case.
    ''' </summary>
    Private Sub SaveCurrentWorkspaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveWorkspaceToolStripMenuItem.Click, btnSaveWorkspace.Click
        _wsc.saveLayout(_dockingManager)
        If Not My.Computer.FileSystem.FileExists(_wsc.LastSavedAs) Then
            SaveAsCurrentWorkspaceToolStripMenuItem_Click(sender, e)
            Exit Sub
        Else
            _wsc.SaveThisWorkspace()
        End If

    End Sub

    ''' <summary>
    ''' The workspace is added to the recent list only when SaveAsThisWorkspace returns a non-empty
    ''' path.
    ''' </summary>
    Private Sub SaveAsCurrentWorkspaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAsWorkspaceToolStripMenuItem.Click, btnSaveAsWorkspace.Click
        _wsc.saveLayout(_dockingManager)
        Dim file = _wsc.SaveAsThisWorkspace()
        If Not String.IsNullOrEmpty(file) Then
            addMostRecentWorkspace(file)
        End If
    End Sub

    ''' <summary>
    ''' Runs two blocking, compacting collections of generation 2, each followed by a wait for
    ''' finalizers. The large object heap compaction mode goes back to its default after a full
    ''' blocking collection, so it is set again before each pass.
    ''' </summary>
    Private Sub ForceGarbageCollectionRun(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Runtime.GCSettings.LargeObjectHeapCompactionMode = Runtime.GCLargeObjectHeapCompactionMode.CompactOnce
        GC.Collect(2, GCCollectionMode.Forced, True, True)
        GC.WaitForPendingFinalizers()

        ' The second pass can reclaim objects that were kept alive until their finalizers ran
        ' after the first.
        Runtime.GCSettings.LargeObjectHeapCompactionMode = Runtime.GCLargeObjectHeapCompactionMode.CompactOnce
        GC.Collect(2, GCCollectionMode.Forced, True, True)
        GC.WaitForPendingFinalizers()
    End Sub


    ''' <summary>
    ''' Create a new workspace. This will close the current workspace, and open a clean workspace with the same name.
    ''' </summary>
    Private Sub newWorkspace()
        ' The new controller is built from the current instrument settings before closeWorkspace
        ' sets _wsc to Nothing, so a workspace must exist when this runs. Clearing Changed and
        ' LastSavedAs afterwards disables the save button and sends the next Save through Save As.
        Dim w = New WorkspaceController(_wsc.Cytosettings)

        saveWorkSpace(True)
        closeWorkspace()
        connectWorkspace(w) 'you always connect the new workspace to a new GUI, so disconnect any previous GUIS
        _wsc.Changed = False
        _wsc.LastSavedAs = ""

        _wsc.updateMDIItems()
        enableSaveButton()

    End Sub

    ''' <summary>
    ''' The file list is taken before the workspace is replaced, and each file is then opened again
    ''' into the empty workspace. openFile is an Async Sub, so these openings start one after
    ''' another without waiting and can overlap; RegisterOpening keeps duplicates out.
    ''' </summary>
    Private Sub clearWorkspace()
        Dim list As List(Of String) = _wsc.getListOfFiles
        newWorkspace()
        For index As Integer = 0 To list.Count - 1
            openFile(list(index))
        Next
        GUIFileOpen()
    End Sub

    ''' <summary>
    ''' A new workspace keeps the open files, because clearWorkspace reopens them into it; the file
    ''' drop-down is closed first.
    ''' </summary>
    Private Sub NewWorkspaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewWorkspaceToolStripMenuItem.Click, btnNewWorkspace.Click
        btndropFile.IsOpen = False
        clearWorkspace()
    End Sub

    Private Sub OpenWorkspaceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenWorkspaceToolStripMenuItem.Click, btnOpenWorkspace.Click
        openWorkspace()
    End Sub

    ''' <summary>
    ''' Starts in the folder of the last saved workspace while it still exists, otherwise in the
    ''' standard workspace directory.
    ''' </summary>
    Private Sub openWorkspace()
        Dim dlg As New Microsoft.Win32.OpenFileDialog

        ' try to locate the correct directory
        If _wsc Is Nothing OrElse String.IsNullOrEmpty(_wsc.LastSavedAs) OrElse Not My.Computer.FileSystem.DirectoryExists(IO.Path.GetDirectoryName(_wsc.LastSavedAs)) Then
            dlg.InitialDirectory = Dirs.stdWorkspaceDirPath
        Else
            dlg.InitialDirectory = System.IO.Path.GetDirectoryName(_wsc.LastSavedAs)
        End If
        dlg.Filter = "CytoClus 4 workspace files (*.cmw)|*.cmw"

        If dlg.ShowDialog Then
            openWorkspaceFromPath(dlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Swaps only the reference and the event wiring; the previous controller is not closed here,
    ''' so callers run closeWorkspace first where that is needed. Moving the handlers means only the
    ''' current controller drives the save button and GUIFileOpen.
    ''' </summary>
    Private Sub connectWorkspace(w As WorkspaceController)
        '**********************************Remove the code which links the active workspaceController with the events
        If _wsc IsNot Nothing Then
            RemoveHandler _wsc.changedEvent, AddressOf enableSaveButton
            RemoveHandler _wsc.WorkFileClosed, AddressOf GUIFileOpen
        End If

        '********************************** link the new code to the workspaceclass
        _wsc = w
        _wsc.InitializeMultiFileStatistics(_multiFileStatistics)
        AddHandler _wsc.changedEvent, AddressOf enableSaveButton
        AddHandler _wsc.WorkFileClosed, AddressOf GUIFileOpen
    End Sub

    ''' <summary>
    ''' The handlers are removed only after Close, so any WorkFileClosed raised while closing still
    ''' reaches GUIFileOpen. Does nothing when no workspace exists.
    ''' </summary>
    Private Sub closeWorkspace()
        '*********** first of all close all files, than close the workspace. throws GUIopenClose event
        If _wsc IsNot Nothing Then
            _wsc.Close()
            RemoveHandler _wsc.changedEvent, AddressOf enableSaveButton
            RemoveHandler _wsc.WorkFileClosed, AddressOf GUIFileOpen
            _wsc = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Save the current layout of the CytoCusDocking manager and the autoresume file. If checkToSave is on and the workspace has been saved before, ask the user to save unsaved changes to the workspace.
    ''' </summary>
    ''' <param name="checkToSave"></param>
    Private Sub saveWorkSpace(checkToSave As Boolean)
        If _wsc IsNot Nothing Then
            _wsc.saveLayout(_dockingManager)
            _wsc.SaveAutoResume()
            ' The prompt appears only when checkToSave is True, the workspace was saved before
            ' under a name, and it has changed since.
            If Not String.IsNullOrEmpty(_wsc.LastSavedAs) And checkToSave Then
                If _wsc.Changed Then
                    Dim das = MsgBox("Unsaved changes were made to the workspace, would you like to save them?", MsgBoxStyle.YesNo, "Unsaved changes")
                    If das = MsgBoxResult.Yes Then
                        _wsc.SaveThisWorkspace()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub enableSaveButton()
        ' Runs on every changedEvent of the connected controller and from GUIFileOpen; it reads
        ' _wsc without a null check.
        btnSaveWorkspace.IsEnabled = _wsc.Changed
    End Sub

    Private Sub ParticleViewerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParticleViewerToolStripMenuItem.Click
        btnOtherPlot.IsOpen = False
        _wsc.addPulsePlot()
    End Sub

    Private Sub addNewPlot(def As PlotSettings.DotPlotDefinition)
        _wsc.addCytogram(def)
    End Sub

    Private Sub add3dPlot()
        _wsc.add3DPlot()
    End Sub

    Private Sub addNewHistogram(definition As PlotSettings.HistPlotDefinition)
        _wsc.addHistogram(definition)
    End Sub

    ''' <summary>
    ''' Built from the instrument settings; if a cytogram with the same axes already exists, it
    ''' beeps instead of adding a duplicate.
    ''' </summary>
    Private Sub AddAlignmentDotplotToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddAlignmentDotplotToolStripMenuItem.Click

        btnOtherPlot.IsOpen = False
        Dim def = AlignMDIItem.getAlignDef(_wsc.Cytosettings)
        If Not _wsc.containsCytogram(def.xAxis, def.yAxis) Then
            _wsc.addCytogram(def)
        Else
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' Same duplicate check by axis pair as the alignment plot.
    ''' </summary>
    Private Sub AddImageFocusMenuItem_Click(sender As Object, e As EventArgs) Handles AddImageFocusMenuItem.Click

        btnOtherPlot.IsOpen = False
        Dim def = ImageFocusMDIItem.getChannelDef(_wsc.Cytosettings)
        If Not _wsc.containsCytogram(def.xAxis, def.yAxis) Then
            _wsc.addCytogram(def)
        Else
            Beep()
        End If
    End Sub

    Private Sub dotplotLayoutChanged()
        ' Object.Equals with Nothing is True only when _wsc is Nothing, so the set colours are
        ' refreshed only while a workspace exists.
        If Not Object.Equals(_wsc, Nothing) Then
            _setsList.updateSetColors()
        End If
    End Sub

    ''' <summary>
    ''' Removes later duplicates, ignoring case and keeping the first occurrence; the given list is
    ''' changed in place and returned. Upper-case copies are compared, and walking i downward means
    ''' removing strlist(i) never shifts an index still to be checked, so the copy stays aligned.
    ''' E.g. a, B, A: i=2 matches j=0 and is removed, giving a, B. The cost grows with the square of
    ''' the list length.
    ''' </summary>
    Private Function removeDuplicateStringsCaseInsensitive(ByVal strlist As List(Of String)) As List(Of String)
        Dim StrListCopyToUpper As New List(Of String)
        For i As Integer = 0 To strlist.Count - 1
            StrListCopyToUpper.Add(strlist(i).ToUpper)
        Next
        For i As Integer = StrListCopyToUpper.Count - 1 To 0 Step -1
            For j As Integer = i To 0 Step -1
                If i <> j Then
                    If StrListCopyToUpper(i) = StrListCopyToUpper(j) Then
                        strlist.RemoveAt(i)
                        Exit For
                    End If
                End If
            Next
        Next
        Return strlist
    End Function

    ''' <summary>
    ''' Raises PropertyChanged on this window's dispatcher thread: directly when already on it,
    ''' otherwise queued with BeginInvoke, so bindings update on the UI thread even when
    ''' registration happens elsewhere.
    ''' </summary>
    Protected Sub DispatchPropertyChanged(propertyName As String)

        If Dispatcher.CurrentDispatcher Is Me.Dispatcher Then
            SendPropertyChanged(propertyName)
        Else
            Dispatcher.BeginInvoke(Sub() SendPropertyChanged(propertyName))
        End If

    End Sub

    Protected Sub SendPropertyChanged(propertyName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub

    ''' <summary>
    ''' Conditional drops calls to this empty method unless the "Debug" symbol is defined where the
    ''' call is compiled.
    ''' </summary>
    <Conditional("Debug")>
    Protected Sub VerifyCalledOnUIThread()

    End Sub

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

End Class
