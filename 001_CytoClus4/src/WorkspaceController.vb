' Holds the set of open WorkFiles together with the workspace-wide plot definitions (cytograms, 3D
' plots, histograms) and CytoSets, and pushes every change made here out to each WorkFile so all
' open files show the same plots and sets. Edits set Changed, which also reports true when any
' WorkFile is dirty. The whole controller is binary-serialized for Save and the autoresume copy;
' events, the logger and the dispatcher are NonSerialized, and OnDeserializedMethod rebuilds what
' is needed. File loads bracket themselves with fileLoadingCount, and updateAfterWorkfilesLoaded
' waits for it to reach zero before raising updateMultiFileStats.
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports Xceed.Wpf.AvalonDock.Layout.Serialization
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.AvalonDock
Imports System.Threading
Imports SolraVik.CytoSettings
Imports SolraVik.PlotSettings
Imports SolraVik.Data
Imports SolraVik.Data.ParticleHandling.Channel
Imports System.Runtime.Serialization.Formatters.Binary
Imports SolraVik.Data.DataBase
Imports System.Threading.Tasks
Imports SolraVik
Imports SolraVik.Data.Analysis
Imports SolraVik.Serializing

<Serializable> Partial Public Class WorkspaceController
    Implements INotifyPropertyChanged

    Public Property ConcentrationMode As ConcentrationModeEnum = ConcentrationModeEnum.LowConcentration

    Private _version As New Serializing.VersionTrackableClass(New Date(2015, 11, 16))
    ''' <summary>
    ''' Docking layout stream saved with the workspace; replaced by saveLayout, or by SaveAutoResume
    ''' when a reset layout is passed.
    ''' </summary>
    Private _avalonLayoutVersioned As LayoutVersioned
    ''' <summary>
    ''' Every open file. List order sets the TitleIDs given by setWorkfileTitleIDs, and index 0
    ''' supplies the Cytosettings property.
    ''' </summary>
    Private _workfiles As New List(Of WorkFile)
    ''' <summary>
    ''' Fallback settings used when no WorkFile with a Datafile is open; refreshed from the first
    ''' WorkFile each time Cytosettings is read.
    ''' </summary>
    Private _cytosettings As CytoSettings.SolraVikSetting

    Public ReadOnly Property Cytosettings As CytoSettings.SolraVikSetting
        Get
            ' The first WorkFile's settings are also cached in the field, so after all files close
            ' the last seen settings are still returned.
            If _workfiles IsNot Nothing AndAlso _workfiles.Count > 0 AndAlso _workfiles(0).Datafile IsNot Nothing Then
                _cytosettings = _workfiles(0).Datafile.CytoSettings
            End If
            Return _cytosettings
        End Get
    End Property

    ''' <summary>
    ''' NonSerialized so that subscribers are not pulled into the serialized object graph; the same
    ''' holds for the other events.
    ''' </summary>
    <NonSerialized> Public Event UpdateSets(ByVal selectSetID As Integer)

    Private _lastSavedAs As String

    Public Property LastSavedAs As String
        Get
            ' Never returns Nothing; an empty string means the workspace has no user-chosen file
            ' yet, which SaveThisWorkspace and SaveAsThisWorkspace test for.
            If _lastSavedAs Is Nothing Then
                Return ""
            End If
            Return _lastSavedAs
        End Get
        Set(value As String)
            _lastSavedAs = value
        End Set
    End Property

#Region "Initialisers"

    ''' <summary>
    ''' Every other constructor chains here, so each new controller starts with the default
    ''' file-info column visibility.
    ''' </summary>
    Public Sub New()
        InitializeFileInfoColumnVisibility()
    End Sub

    Public Sub New(cytosettings As CytoSettings.SolraVikSetting)
        Me.New()
        _cytosettings = cytosettings
    End Sub

    Public Sub New(wf As WorkFile)
        Me.New()
        ' wf.Datafile must not be Nothing here; the WorkFile itself is not added to the list.
        _cytosettings = wf.Datafile.CytoSettings
    End Sub

    ''' <summary>
    ''' Builds a workspace that keeps the current settings and files but takes sets and 2D and
    ''' histogram plot definitions from an imported Workspace.
    ''' </summary>
    Public Sub New(currentWorkspace As WorkspaceController, importWorkspace As Workspace)
        Me.New()
        _cytosettings = currentWorkspace.Cytosettings
        _sets = importWorkspace.Sets
        _cytogramDefs = importWorkspace.Dotplots
        _histogramDefs = importWorkspace.HistogramPlots

        For Each localWorkfile As WorkFile In currentWorkspace._workfiles
            ' A serialize/deserialize round trip gives a deep copy, so the new controller owns
            ' WorkFiles separate from those still held by currentWorkspace.
            Dim newWorkfile As WorkFile = Serializing.deserializeStream(Serializing.serializeToStream(localWorkfile))
            addWorkfile(newWorkfile)
        Next
        ' Copied files are told when the imported workspace had no pulse viewer open.
        If (Not importWorkspace.PulsePlotIsOpen) Then
            For Each wf In _workfiles
                wf.importNoPulseViewerOpen()
            Next
        End If
    End Sub


#End Region

#Region " - - - - - WorkFiles - - - - - "

    ''' <summary>
    ''' checks if the file is loaded into the workfiles
    ''' </summary>
    ''' <param name="file"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fileExists(ByVal file As String) As Boolean
        ' Compares against the full stored FileName with VB string equality; the first match
        ' returns.
        For Each wf As WorkFile In _workfiles
            If wf.FileName = file Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Sub fileSelectTab(ByVal file As String)
        ' Does not stop at the first match, so every WorkFile with that name gets SelectTab.
        For Each wf As WorkFile In _workfiles
            If wf.FileName = file Then
                wf.SelectTab()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only ever incremented, so IDs handed out by addWorkfile start at 1 and are not reused after
    ''' a file closes.
    ''' </summary>
    Private _nextWorkID As Integer

    ''' <summary>
    ''' Adds a loaded file to the WorkFiles list
    ''' </summary>
    ''' <param name="wf"></param>
    ''' <remarks></remarks>
    Public Function addWorkfile(ByVal wf As WorkFile) As Integer
        ' TitleIDs are not renumbered here; loadFile does that once the GUI is built.
        _workfiles.Add(wf)
        Return Interlocked.Increment(_nextWorkID)
    End Function

    <NonSerialized> Public Event WorkFileClosed()
    Public Sub removeWorkfile(wf As WorkFile)
        ' Renumbering after removal keeps TitleIDs contiguous, e.g. closing the second of three
        ' files leaves IDs 1 and 2.
        _workfiles.Remove(wf)
        setWorkfileTitleIDs()
        RaiseEvent WorkFileClosed()
    End Sub

    Public Sub CloseAllFiles()
        ' A snapshot is iterated so the loop stays valid if closing a file changes _workfiles.
        For Each wf As WorkFile In New List(Of WorkFile)(_workfiles)
            wf.closeMe()
        Next
        ' Setting false also clears the Changed flag of any WorkFile still in the list.
        Changed = False
    End Sub

    Public Sub InvalidateAllCroppedImages()
        For Each wf As WorkFile In _workfiles
            wf.InvalidateAllCroppedImages()
        Next
    End Sub

    ''' <summary>
    ''' Gets the active list file. If none is active, another one than any open file is returned OR nothing is returned
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getActiveWorkFile() As WorkFile
        ' First pass wants a fully loaded file whose tab is selected; AndAlso keeps GUITab from
        ' being touched on files still loading.
        For Each wf As WorkFile In _workfiles
            If wf.FinishedLoading AndAlso wf.GUITab.LayoutDoc.IsSelected Then Return wf
        Next
        ' Fallback is the first loaded file in list order; Nothing only when no file has finished
        ' loading.
        For Each wf As WorkFile In _workfiles
            If wf.FinishedLoading Then Return wf
        Next
        Return Nothing
    End Function

    Public Function getListOfFiles() As List(Of String)
        Dim files As New List(Of String)

        For i As Integer = 0 To _workfiles.Count - 1
            files.Add(_workfiles(i).FileName)
        Next
        Return files
    End Function

    Public ReadOnly Property NumberOfWorkfiles As Integer
        Get
            ' Guards against a list that was not restored, returning 0 instead of throwing.
            If _workfiles Is Nothing Then
                Return 0
            Else
                Return _workfiles.Count
            End If
        End Get
    End Property

    Public Sub setWorkfileTitleIDs()
        ' Title IDs are 1-based positions in _workfiles.
        For i As Integer = 0 To _workfiles.Count - 1
            _workfiles(i).TitleID = i + 1
        Next
    End Sub

#End Region

#Region " - - - - - WORKSPACE - - - - - "
    'Saving, resuming, etc. at workspace level

    Private _changed As Boolean

    Public Property Changed As Boolean
        Get
            ' Any dirty WorkFile makes the whole workspace report changed, whatever _changed
            ' holds.
            For Each Workfile As WorkFile In _workfiles
                If Workfile.Changed Then
                    Return True
                End If
            Next
            'If we get here, we haven't returned yet:
            Return _changed

        End Get
        Set(value As Boolean)
            ' Compares against the aggregated getter, not _changed. Example: _changed false and
            ' one WorkFile dirty; setting false finds true <> false, clears every WorkFile and
            ' raises changedEvent. Setting true while a WorkFile is already dirty changes nothing
            ' and raises no event.
            If Changed <> value Then
                _changed = value
                If value = False Then
                    ' Also set all Workfiles to not changed
                    For Each Workfile As WorkFile In _workfiles
                        Workfile.Changed = False
                    Next
                End If
                RaiseEvent changedEvent()
            End If
        End Set
    End Property
    Public Function SaveAsThisWorkspace() As String
        Dim dialog As New SaveFileDialog()
        ' Without a previous save the dialog opens in the standard workspace folder, otherwise in
        ' the folder of the last saved file.
        If String.IsNullOrEmpty(LastSavedAs) Then
            dialog.InitialDirectory = Dirs.stdWorkspaceDirPath
        Else
            dialog.InitialDirectory = System.IO.Path.GetDirectoryName(LastSavedAs)
        End If
        dialog.Filter = "CytoClus 4 workspace files (*.cmw)|*.cmw"
        ' The suggested name carries today's date in yyyy-MM-dd form.
        dialog.FileName = "Workspace_" + Now().ToString("yyyy-MM-dd") + ".cmw"

        If (dialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' LastSavedAs is set before saving because SaveThisWorkspace writes to that path.
            LastSavedAs = dialog.FileName
            SaveThisWorkspace()
            Return dialog.FileName
        End If
        ' Cancelled: no file was written.
        Return ""
    End Function


    Public Sub SaveThisWorkspace()
        ' Changed is cleared before writing, so the saved file records an unchanged state. It
        ' is set again if Save throws. The autoresume copy is written even when there is
        ' no LastSavedAs.
        Changed = False
        If Not String.IsNullOrEmpty(LastSavedAs) Then
            Try
                Save(LastSavedAs)
            Catch
                Changed = True
                Throw
            End Try
        End If
        ' SaveAutoResume handles its own errors with a message box, so a failed autoresume copy
        ' does not throw here.
        SaveAutoResume()
    End Sub

    <NonSerialized> Public Event changedEvent()

    ''' <summary>
    ''' Shared logger named after this class; used to record autoresume save failures.
    ''' </summary>
    <NonSerialized> Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region ' Save/load workspace

#Region "Autoresume"

    ''' <summary>
    ''' Set only by SaveAutoResume when a reset layout is given; while true, saveLayout keeps the
    ''' stored reset layout instead of the live one.
    ''' </summary>
    Private _ClearLayout As Boolean

    ''' <summary>
    ''' saves workspace with the filename autoresume_serialnumber
    ''' This function can be used to save a layout independent of the workspace.
    ''' </summary>
    ''' <param name="resetLayout"></param>
    ''' <remarks></remarks>
    Public Sub SaveAutoResume(Optional resetLayout As System.IO.MemoryStream = Nothing)
        ' The closed check sits outside the Try, so this exception reaches the caller instead of
        ' the message box.
        If _isClosed Then
            Throw New Exception("Workspace was closed and cannot be saved.")
        End If
        Try
            ' A reset layout replaces the stored one and sets _ClearLayout, so the next load of
            ' this file can tell the GUI to reset.
            If Not resetLayout Is Nothing Then
                _ClearLayout = True
                _avalonLayoutVersioned = New LayoutVersioned()
                _avalonLayoutVersioned.layout = resetLayout
            End If
            ' The autoresume file has no extension and is keyed by the instrument serial number; a
            ' missing Cytosettings fails inside the Try and is reported to the user.
            Save(Dirs.stdWorkspaceDirPath + "autoresume_" + Cytosettings.SerialNumber)
        Catch ex As Exception
            _log.Error("Could not save AutoResume file", ex)
            MessageBox.Show(String.Format("Could not save workspace: '{0}'", ex.Message), "Error Saving Workspace", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Determine if we need to reset the GUI layout
    ''' </summary>
    Public ReadOnly Property ClearLayout() As Boolean
        Get
            Return _ClearLayout
        End Get
    End Property

#End Region

    Private Function CheckLoadPreviousDataFiles() As Boolean
        ' AskUser shows the dialog with file names stripped of folder and extension; any other
        ' configured value decides without asking.
        Select Case My.Settings.fileOpenPreviousDataFiles
            Case FileBehaviorOnStartup.AskUser
                Dim fileListNames As List(Of String) = _workfiles.Select(Function(wf As WorkFile) System.IO.Path.GetFileNameWithoutExtension(wf.FileName)).ToList()
                Dim dialog As New dlgLoadDataFiles(fileListNames)
                Dim result As DialogResult = dialog.ShowDialog()
                If dialog.RememberChoice Then
                    ' A remembered choice is stored as LoadDataFiles for Yes and
                    ' DoNotLoadDataFiles for any other dialog result.
                    My.Settings.fileOpenPreviousDataFiles = If(result = DialogResult.Yes, FileBehaviorOnStartup.LoadDataFiles, FileBehaviorOnStartup.DoNotLoadDataFiles)
                End If
                Return result = DialogResult.Yes
            Case FileBehaviorOnStartup.LoadDataFiles
                Return True
            Case FileBehaviorOnStartup.DoNotLoadDataFiles
                Return False
            Case Else
                ' An enum value outside the three handled cases stops the load with an exception.
                Throw New Exception(String.Format("Unsupported option for handling opened datafiles: '{0}'", My.Settings.fileOpenPreviousDataFiles.ToString()))
        End Select
    End Function

    Private Sub reopenGUITab(ByVal wf As WorkFile, tabLayoutDocumentPane As LayoutDocumentPane)
        ' initGUI must run first, because it is what provides the GUITab whose LayoutDoc is added
        ' to the pane.
        wf.initGUI()
        tabLayoutDocumentPane.Children.Add(wf.GUITab.LayoutDoc)
        wf.GUITab.SelectTab()
    End Sub

    Public Sub loadFile(ByVal wf As WorkFile)
        ' The counter is raised for the whole load so updateAfterWorkfilesLoaded, called at the
        ' end, waits for this and any other loads still running.
        Interlocked.Increment(fileLoadingCount)
        wf.loadGUI()
        wf.GUITab.hideLoadLayout()
        ' The selected tab is rearranged before this file is updated, then this file's tab is
        ' rearranged once its plots exist.
        rearrangeSelected()
        wf.updateAll()
        wf.GUITab.Rearrange(-1, -1)
        setWorkfileTitleIDs()
        Interlocked.Decrement(fileLoadingCount)
        updateAfterWorkfilesLoaded()
    End Sub

    Private Async Function reloadFileAsync(wf As WorkFile) As Task
        ' The token source is local and is only passed to loadFileAsync, so only that load can
        ' request cancellation.
        Dim cancellation As New CancellationTokenSource()
        Interlocked.Increment(fileLoadingCount)
        Try
            Await wf.loadFileAsync(cancellation)
            ' ReloadWorkFile runs on a thread-pool thread; the GUI steps after it run back on the
            ' awaiting context.
            Await Task.Run(Sub() wf.ReloadWorkFile())
            ' A cancelled load closes the WorkFile instead of building its GUI.
            If cancellation.IsCancellationRequested Then
                wf.closeMe()
            Else
                wf.loadGUI()
                wf.GUITab.hideLoadLayout()
                wf.updateAll()
            End If
        Finally
            ' Finally lowers the counter even when loading throws, so waiters in
            ' updateAfterWorkfilesLoaded are not held forever by a failed reload.
            Interlocked.Decrement(fileLoadingCount)
        End Try
    End Function

    Public Async Sub updateAfterWorkfilesLoaded()
        ' Polls every 100 ms on a thread-pool thread, so the caller's thread is not blocked; the
        ' event is raised afterwards on the context that called this method.
        Await Task.Run(Sub()
                           While fileLoadingCount > 0
                               Thread.Sleep(100)
                               Console.WriteLine("fileLoadingCount: {0}", fileLoadingCount)
                           End While
                       End Sub)
        RaiseEvent updateMultiFileStats()
    End Sub

    ''' <summary>
    ''' Closes all tabs of this workspace
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close()
        ' Iterates a snapshot because closing files may change _workfiles.
        For Each wf As WorkFile In New List(Of WorkFile)(_workfiles)
            wf.closeMe()
        Next
        ' deleteAllSets leaves only the set with ID 0, and Sets.Clear then empties the list, so
        ' the closed workspace keeps no sets.
        deleteAllSets()
        Sets.Clear()
        ' From here on Save and SaveAutoResume throw.
        _isClosed = True
        Changed = False
    End Sub

    ''' <summary>
    ''' Save Workspace to file
    ''' </summary>
    ''' <param name="filename">Name of file</param>
    ''' <remarks></remarks>
    Public Sub Save(filename As String)
        If _isClosed Then
            Throw New Exception("Workspace was closed and cannot be saved.")
        End If
        ' Writes the whole controller, including its WorkFiles, sets, plot definitions and layout;
        ' NonSerialized fields are left out.
        Serializing.SaveToFile(filename, Me)
    End Sub

    ''' <summary>
    ''' Must run before Save for the written file to carry the current docking layout.
    ''' </summary>
    Public Sub saveLayout(dockingManager As DockingManager)
        ' A reset layout stored by SaveAutoResume is kept until the reloaded workspace shows it.
        If _ClearLayout Then Return
        Dim serializer As XmlLayoutSerializer = New XmlLayoutSerializer(dockingManager)
        _avalonLayoutVersioned = New LayoutVersioned
        ' The XML layout is written into the fresh LayoutVersioned's MemoryStream, which is then
        ' serialized with the workspace.
        serializer.Serialize(_avalonLayoutVersioned.layout)
    End Sub


#Region " - - - - - MultiFileStatistics - - - - - "

    Public Sub InitializeMultiFileStatistics(ByVal view As ctrlMultiFileStatistics)
        ' Passes the live list, not a copy.
        view.init(_workfiles, Me)
    End Sub

    <NonSerialized> Public Event updateMultiFileStats()

#End Region

    <OnDeserialized()>
    Private Sub OnDeserializedMethod(ByVal context As StreamingContext)
        ' A saved loading count has no meaning after a reload, so it is reset to zero.
        fileLoadingCount = 0

        ' Files saved without column visibility get the defaults rebuilt.
        If _fileInfoColumnVisibility Is Nothing Then
            LoadColumnVisibility()
        End If

        ' Deserialization does not run field initializers, so the NonSerialized dispatcher is
        ' taken from the thread doing the deserializing.
        _dispatcher = Windows.Threading.Dispatcher.CurrentDispatcher
    End Sub

    ''' <summary>
    ''' Column names shown by default; a name not found among the database's file columns is ignored
    ''' by LoadColumnVisibility.
    ''' </summary>
    <NonSerialized> Private Shared DEFAULT_VISIBLE_FILEINFO_COLUMN As String() =
        {
        "Particles",
        "Duration",
        "Start",
        "System temperature",
        "Laser temperature",
        "Differential pressure",
        "Absolute pressure",
        "Concentration",
        "Pictures",
        "Analysed volume",
        "File name",
        "File size"
    }
    Private Sub LoadColumnVisibility()
        ' Replaces any existing visibility map instead of merging into it.
        _fileInfoColumnVisibility = New Dictionary(Of String, Boolean)

        'Read all columns and add them to the list with default false
        Dim datacolumnList As List(Of DataColumn) = cyzDB.GetAllFileColumns(cyzDB.modeEnum.ClassicView).Item1
        ' Every known file column starts hidden.
        For i As Integer = 0 To datacolumnList.Count - 1
            Dim name As String = datacolumnList(i).ColumnName
            _fileInfoColumnVisibility.Add(name, False)
        Next

        'Set the default column visibility that should be shown
        For index As Integer = 0 To DEFAULT_VISIBLE_FILEINFO_COLUMN.Length - 1
            ' Only defaults that exist as database columns are switched on; no new keys are added
            ' in this step.
            If (_fileInfoColumnVisibility.ContainsKey(DEFAULT_VISIBLE_FILEINFO_COLUMN(index))) Then
                _fileInfoColumnVisibility(DEFAULT_VISIBLE_FILEINFO_COLUMN(index)) = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Called from the constructor, when PropertyChanged usually has no subscribers yet.
    ''' </summary>
    Private Sub InitializeFileInfoColumnVisibility()
        'Determine the default which columns are visible
        LoadColumnVisibility()
        DispatchPropertyChanged("FileInfoColumnVisibility")
    End Sub
    Public Function GetFileInfoColumnVisibility(name As String) As Boolean
        ' An unknown column is recorded as visible and stays in the map, without raising
        ' PropertyChanged.
        If (Not _fileInfoColumnVisibility.ContainsKey(name)) Then
            _fileInfoColumnVisibility.Add(name, True)
        End If
        Return _fileInfoColumnVisibility(name)
    End Function
    Public Sub SetFileInfoColumnVisibility(columnName As String, visible As Boolean)
        ' A new column is stored with the requested value and always raises the event.
        If (Not _fileInfoColumnVisibility.ContainsKey(columnName)) Then
            _fileInfoColumnVisibility.Add(columnName, visible)
        Else
            Dim currentValue As Boolean = _fileInfoColumnVisibility(columnName)
            ' Setting the value already held returns early, so no PropertyChanged is raised.
            If (currentValue <> visible) Then
                _fileInfoColumnVisibility(columnName) = visible
            Else
                Return
            End If
        End If
        DispatchPropertyChanged("FileInfoColumnVisibility")
    End Sub

#Region "INotifyPropertyChanged Members"
    <NonSerialized> Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public ReadOnly Property Dispatcher As Windows.Threading.Dispatcher
        Get
            Return _dispatcher
        End Get
    End Property
    ''' <summary>
    ''' Queue a PropertyChanged event to the main dispatcher
    ''' </summary>
    ''' <param name="propertyName">The property name to send</param>
    Protected Sub DispatchPropertyChanged(ByVal propertyName As String)
        ' On the captured dispatcher's thread the event is raised at once; from any other thread
        ' it is queued with BeginInvoke and runs later on that dispatcher.
        If Windows.Threading.Dispatcher.CurrentDispatcher Is Dispatcher Then
            SendPropertyChanged(propertyName)
        Else
            _dispatcher.BeginInvoke(Sub() Me.SendPropertyChanged(propertyName))
        End If
    End Sub
    Protected Sub SendPropertyChanged(ByVal propertyName As String)
        ' Raises on the calling thread; DispatchPropertyChanged is the thread-aware entry point.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    <Conditional("Debug")>
    Protected Sub VerifyCalledOnUIThread()
    End Sub
#End Region

    ''' <summary>
    ''' Call for all files where the singleShape Items (BinEditor, etc) need to be updated
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub updateMDIItems()
        ' Refreshes every WorkFile, not only the selected one.
        For Each wf As WorkFile In _workfiles
            wf.updateAll()
        Next
    End Sub

    Public Sub rearrangeSelected()
        For Each wf As WorkFile In _workfiles
            ' Only the WorkFile whose tab is selected is rearranged.
            If wf.GUITab.LayoutDoc.IsSelected Then
                wf.GUITab.Rearrange(-1, -1)
            End If
        Next
    End Sub

    Public Sub addPulsePlot()
        ' Does not set Changed.
        For Each wf As WorkFile In _workfiles
            wf.addPulsePlot()
        Next
    End Sub

    Public Sub removePulsePlot()

    End Sub

    Public Sub addCytogram(ByVal def As DotPlotDefinition)
        ' No duplicate check here; AddCytogramForSet checks with containsCytogram before calling.
        Changed = True
        _cytogramDefs.Add(def)
        For Each wf As WorkFile In _workfiles
            ' Each WorkFile gets the same definition instance.
            wf.addCytogram(def, False)
        Next
    End Sub
    Public Sub removeCytogram(ByVal def As DotPlotDefinition)
        Changed = True
        ' WorkFiles drop their plot first; the workspace list is then searched by axes, not by
        ' reference.
        For Each wf As WorkFile In _workfiles
            wf.removeCytogram(def)
        Next

        Dim tempDef As DotPlotDefinition = Nothing
        For Each dotDef As DotPlotDefinition In _cytogramDefs
            ' The loop keeps overwriting tempDef, so when several definitions share both axes the
            ' last one is removed and the others stay.
            If dotDef.xAxis = def.xAxis And dotDef.yAxis = def.yAxis Then tempDef = dotDef
        Next
        If tempDef IsNot Nothing Then _cytogramDefs.Remove(tempDef)

        ' Plot IDs are recounted in every file after removal.
        For Each workFile As WorkFile In _workfiles
            workFile.reCountCytogramIDs()
        Next
        RaiseEvent updateMultiFileStats()
    End Sub
    ''' <summary>
    ''' Order matters: a plot with X and Y swapped does not match.
    ''' </summary>
    Public Function containsCytogram(ByVal x As Axis, ByVal y As Axis) As Boolean
        For Each def As DotPlotDefinition In _cytogramDefs
            If def.xAxis = x And def.yAxis = y Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' True when the axis is used as X or as Y by any 2D definition.
    ''' </summary>
    Public Function containsCytogram(ByVal ax As Axis) As Boolean
        For Each def As DotPlotDefinition In _cytogramDefs
            If def.xAxis = ax Or def.yAxis = ax Then Return True
        Next
        Return False
    End Function
    Public ReadOnly Property Cytograms As List(Of DotPlotDefinition)
        Get
            Return _cytogramDefs
        End Get
    End Property

#Region "3D Gating related calls"

    Private _cytogramDefs As New List(Of DotPlotDefinition)
    Private _collectionOfProfilesDefs As New List(Of CollectionOfProfilesDefinition)

    Public Sub previewSetInPlots(newset As Analysis.CytoSet)

        For Each wf As WorkFile In _workfiles
            wf.previewSet(newset)
        Next

    End Sub

#End Region

#Region " - - - - - GPS plot - - - - - "
    Public Sub addGPSPlot()
        For Each wf As WorkFile In _workfiles
            wf.addGPSPlot()
        Next
    End Sub

    Public Sub removeGPSPlot()
        ' nothing to do, this should be done through closing the grp or the file
    End Sub
#End Region

#Region " - - - - - 3D Dotplots - - - - - "

    Private _cytograms3DDefs As New List(Of DotPlot3DDefinition)
    Public ReadOnly Property Cytograms3D As List(Of DotPlot3DDefinition)
        Get
            Return _cytograms3DDefs
        End Get
    End Property

    Public Sub add3DPlot()
        ' Needs at least three channels in ChannelList; channel 0 integrated on X and channels 1
        ' and 2 peak on Y and Z.
        Changed = True
        Dim newX As New SingleAxis(Cytosettings.ChannelList(0), ChannelData.ParameterSelector.IntegratedValue, Cytosettings)
        Dim newY As New SingleAxis(Cytosettings.ChannelList(1), ChannelData.ParameterSelector.PeakValue, Cytosettings)
        Dim newZ As New SingleAxis(Cytosettings.ChannelList(2), ChannelData.ParameterSelector.PeakValue, Cytosettings)
        ' The plot number is the list count plus one, e.g. with two 3D plots defined the new one
        ' gets 3.
        Dim newDef As New DotPlot3DDefinition(newX, newY, newZ, _cytograms3DDefs.Count + 1)
        _cytograms3DDefs.Add(newDef)
        For Each wf As WorkFile In _workfiles
            wf.add3DPlot(newDef)
        Next
    End Sub

    Public Sub remove3DPlot(ByVal def As DotPlot3DDefinition)
        Changed = True
        For Each wf As WorkFile In _workfiles
            wf.remove3DPlot(def)
        Next
        For Each dotDef As DotPlot3DDefinition In _cytograms3DDefs
            ' Matches on all three axes and removes only the first hit.
            If dotDef.xAxis = def.xAxis And dotDef.yAxis = def.yAxis And dotDef.zAxis = def.zAxis Then
                _cytograms3DDefs.Remove(dotDef)
                ' Exit For is required: changing the list inside For Each would make the next
                ' iteration throw.
                Exit For
            End If
        Next

        For Each workFile As WorkFile In _workfiles
            workFile.reCount3DPlotIDs()
        Next
    End Sub

    Public Sub update3DDefinitions(def As DotPlot3DDefinition)
        For i As Integer = 0 To _cytograms3DDefs.Count - 1
            ' Matched by GUID; the stored reference is replaced by the passed definition.
            If _cytograms3DDefs(i).GUID = def.GUID Then _cytograms3DDefs(i) = def
        Next
        For Each workFile As WorkFile In _workfiles
            workFile.update3DDefinitions(def)
        Next
    End Sub
#End Region

#Region " - - - - - histogram plots - - - - - "

    Private _histogramDefs As New List(Of HistPlotDefinition)

    Public Sub addHistogram(ByVal def As HistPlotDefinition)
        Changed = True
        ' Definitions are appended without a duplicate check.
        _histogramDefs.Add(def)
        For Each wf As WorkFile In _workfiles
            wf.addHistogram(def)
        Next
    End Sub
    Public Sub removeHistogram(ByVal def As HistPlotDefinition)
        Changed = True
        For Each wf As WorkFile In _workfiles
            wf.removeHistogram(def)
        Next
        For Each histDef As HistPlotDefinition In _histogramDefs
            ' Matches by axis and removes only the first such histogram; Exit For avoids iterating
            ' a changed list.
            If histDef.Axis = def.Axis Then
                _histogramDefs.Remove(histDef)
                Exit For
            End If
        Next
        For Each workFile As WorkFile In _workfiles
            workFile.reCountHistIDs()
        Next
    End Sub
    Public Function containsHistogram(ByVal ax As Axis) As Boolean
        ' True when any histogram uses this exact axis.
        Return _histogramDefs.Exists(Function(hist As HistPlotDefinition) hist.Axis = ax)
    End Function
    Public ReadOnly Property Histograms As List(Of HistPlotDefinition)
        Get
            Return _histogramDefs
        End Get
    End Property
#End Region

#Region " - - - - - Sets - - - - - "

    Private _sets As SetsList
    Private _exclusiveSetMode As Boolean = False
    Public ReadOnly Property Sets As SetsList
        Get
            ' First access creates the list with a gray DefaultSet and selects it, which also
            ' notifies the WorkFiles.
            If _sets Is Nothing Then
                _sets = New SetsList()
                Dim defaultSet As New DefaultSet(Color.Gray)
                _sets.Add(defaultSet)
                SelectSet(defaultSet.ListID)
            End If
            Return _sets
        End Get
    End Property

    'Link to access the selected set
    Private _selectedSetId As Integer
    Public ReadOnly Property SelectedSet As CytoSet
        Get
            ' Looked up by ID on every read.
            Return Sets.FindSetById(_selectedSetId)
        End Get
    End Property

    Public Sub SelectSet(listId As Integer)
        ' Only the ID is stored; each WorkFile refreshes its active-set display and no UpdateSets
        ' event is raised here.
        _selectedSetId = listId
        For Each wf As WorkFile In _workfiles
            wf.updateActiveSetChanged()
        Next
    End Sub

    ''' <summary>
    ''' Adds a new set to the list with standard settings
    ''' </summary>
    Public Sub addNewGateBasedSet()
        Changed = True
        ' Gets the next free "New Set" name and a palette color not yet in use.
        Dim newSet As New gateBasedSet(getNewSetName(), getNewUnusedColor())
        addSet(newSet)
    End Sub


    ''' <summary>
    ''' Adds a new set to the list with settings copied from a existing set
    ''' </summary>
    ''' <param name="newname"></param>
    ''' <param name="newcolor"></param>
    Public Sub addDuplicateSet(newname As String, newcolor As Color, idToDuplicate As Integer)
        Changed = True
        Dim setToDuplicate As CytoSet = Sets.FindSetById(idToDuplicate)
        ' The default set is refused before cloning.
        If TypeOf setToDuplicate Is DefaultSet Then Throw New Exception("You cannot duplicate the default set")
        ' The copy keeps the source's definition; only name and color are changed before it goes
        ' through addSet.
        Dim copiedSet As CytoSet = setToDuplicate.Clone()
        copiedSet.Name = newname
        copiedSet.colorOfSet = newcolor
        addSet(copiedSet)
    End Sub

    ''' <summary>
    ''' Adds a set that is a combination of AND or OR sets
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub addCombinedSet()
        Changed = True
        Dim cmbSets As New dlgSetCombiner(Me)
        ' The preview handler is removed in Finally, so it is detached even if ShowDialog throws.
        AddHandler cmbSets.requestPreview, AddressOf Me.previewSetInPlots

        Try
            If cmbSets.ShowDialog() = DialogResult.OK Then
                addSet(cmbSets.NewSet)
            End If
        Finally
            RemoveHandler cmbSets.requestPreview, AddressOf Me.previewSetInPlots
        End Try
    End Sub

    ''' <summary>
    ''' Adds the unassigned particles set
    ''' </summary>
    Public Sub addUnassignedParticlesSet()
        Changed = True
        ' The new set is given the current Sets list.
        Dim newSet As New UnassignedParticlesSet(Sets, CytoSetDefaultColors.getNextColor)
        addSet(newSet)
    End Sub

    ''' <summary>
    ''' Adds all images
    ''' </summary>
    Public Sub addAllImagesSet()
        Changed = True
        Dim newSet As New AllImagesSet()
        addSet(newSet)
    End Sub

    Public Sub addCropResultsSets()
        Changed = True
        ' Each addSet selects its set, so the failed-crop set ends up selected.
        addSet(New SuccessFullyCroppedImagesSet())
        addSet(New FailedCropImagesSet())
    End Sub

    ''' <summary>
    ''' Adds only unfocused images
    ''' </summary>
    Public Sub addImageFocusSet(newSet As ImageFocusSet)
        Changed = True
        addSet(newSet)
    End Sub

    ''' <summary>
    ''' Adds a list of sets that are loaded from a file
    ''' </summary>
    ''' <param name="setsList">Set that is being added</param>
    ''' <remarks></remarks>
    Public Sub AddSetsList(ByVal setsList As SetsList)
        ' The incoming exclusive-set flag overrides the workspace's own.
        Sets.ExclusiveSets = setsList.ExclusiveSets
        For Each newSet In setsList
            ' Sets are added to the list directly rather than through addSet, so the WorkFiles are
            ' told once through AddSetList.
            Sets.Add(newSet)
        Next
        For Each workfile As WorkFile In _workfiles
            workfile.AddSetList(setsList)
        Next
        For Each newSet In setsList
            ' Gate-based sets get 2D plots for any gate axes not yet shown.
            If TypeOf (newSet) Is gateBasedSet Then
                AddCytogramForSet(CType(newSet, gateBasedSet))
            End If
        Next
        If Sets.Count > 0 Then
            ' Selects the first set of the whole list, not the first set loaded.
            SelectSet(Sets(0).ListID)
            RaiseEvent UpdateSets(Sets(0).ListID)
        End If
    End Sub

    ''' <summary>
    ''' Adds a set to the list with given settings (internal use only)
    ''' If a combinedSet is added, the underlying ORsets will be added too
    ''' </summary>
    ''' <param name="newSet">Set that is being added</param>
    Private Sub addSet(ByVal newSet As CytoSet)
        ' Exact type test; only OrSets marked ChildOnly are added before the combined set, so they
        ' are in the list and WorkFiles first.
        If newSet.GetType = GetType(combinedSet) Then
            Dim combined As combinedSet = newSet
            Dim firstSet As Analysis.CytoSet = combined.Set1
            If firstSet.ChildOnly AndAlso firstSet.GetType Is GetType(OrSet) Then addSet(firstSet)
            Dim secondSet As Analysis.CytoSet = combined.Set2
            If secondSet.ChildOnly AndAlso secondSet.GetType Is GetType(OrSet) Then addSet(secondSet)
        End If
        ' Each added set is pushed to every WorkFile, selected and announced, so a combined set
        ' ends up selected after its parts.
        Sets.Add(newSet)
        _workfiles.ForEach(Sub(workfile As WorkFile) workfile.addSet(newSet))
        SelectSet(newSet.ListID)
        RaiseEvent UpdateSets(newSet.ListID)

    End Sub

    ''' <summary>
    ''' Adds the cytograms for set and updates the workfiles
    ''' </summary>
    ''' <param name="setToCheck">Set that is being added</param>
    ''' <remarks></remarks>
    Public Sub AddCytogramForSet(setToCheck As gateBasedSet)
        Dim gate2Ds As New List(Of Gate2D)
        Dim gate1Ds As New List(Of Gate1D)

        ' Gates are split by type; gates that are neither Gate2D nor Gate1D are ignored.
        For Each gate As IGate In setToCheck.allGates
            Dim g21 As Gate2D = TryCast(gate, Gate2D)
            If g21 IsNot Nothing Then
                gate2Ds.Add(g21)
            Else
                Dim g11 As Gate1D = TryCast(gate, Gate1D)
                If g11 IsNot Nothing Then
                    gate1Ds.Add(g11)
                End If
            End If
        Next

        For Each gate As Gate2D In gate2Ds
            ' One dotplot per missing X/Y pair of a 2D gate.
            If Not containsCytogram(gate.XAxis, gate.YAxis) Then
                addCytogram(New DotPlotDefinition(gate.XAxis, gate.YAxis))
            End If
        Next
        For Each gate As Gate1D In gate1Ds
            ' A 1D gate gets a plot only when its axis is in no cytogram, paired with an
            ' Event_Length axis on Y.
            If Not containsCytogram(gate.Axis) Then
                Dim singleGateAxis As SingleAxis = gate.Axis
                Dim yAxis As SingleAxis
                ' If the gate axis is itself Event_Length peak, Y uses Event_Length integrated so
                ' the two axes differ; otherwise Y is Event_Length peak. The _cytosettings field
                ' is read directly, not the Cytosettings property.
                If singleGateAxis.Channel.Channeltype = ChannelTypesEnum.Event_Length And singleGateAxis.Parameter = ChannelData.ParameterSelector.PeakValue Then
                    yAxis = New SingleAxis(_cytosettings.getChannellistItemByType(ChannelTypesEnum.Event_Length), ChannelData.ParameterSelector.IntegratedValue, _cytosettings)
                Else
                    yAxis = New SingleAxis(_cytosettings.getChannellistItemByType(ChannelTypesEnum.Event_Length), ChannelData.ParameterSelector.PeakValue, _cytosettings)
                End If
                addCytogram(New DotPlotDefinition(singleGateAxis, yAxis))
            End If
        Next
    End Sub

    Public Sub addIIFParametersSet(ByVal newSet As gateBasedSet)
        ' Plots for the set's gates are added before the set.
        AddCytogramForSet(newSet)

        ' sets cannot have the same name
        For Each curset In _sets
            ' Appends " iif" once for each set with a matching name in list order, e.g. "A"
            ' becomes "A iif", and becomes "A iif iif" if "A iif" appears later in the list.
            If curset.Name = newSet.Name Then
                newSet.Name += " iif"
            End If
        Next
        addSet(newSet)
    End Sub

    Public Sub deleteAllSets()
        ' Keeps the set with ID 0 and the exclusive flag; the old list is discarded.
        Dim defaultSet = _sets.FindSetById(0)
        Dim exclusiveSets As Boolean = _sets.ExclusiveSets
        _sets = New SetsList()
        _sets.ExclusiveSets = exclusiveSets
        _sets.Add(defaultSet)
        For Each workfile As WorkFile In _workfiles
            workfile.DeleteAllSets()
        Next

        ' Reselects ID 0, which is the default set kept above.
        SelectSet(0)
        RaiseEvent updateMultiFileStats()
    End Sub

    Public Sub deleteSet(ByVal listId As Integer)
        Changed = True
        Dim setToDelete As CytoSet = Sets.FindSetById(listId)
        ' The default set is refused before anything is removed.
        If setToDelete.type = cytoSetType.DefaultSet Then
            Throw New Exception("You cannot delete the default set!")
        End If
        Dim wasActiveSetIndex As Integer = Sets.indexOf(setToDelete)
        Sets.Remove(setToDelete)
        For Each workfile As WorkFile In _workfiles
            workfile.deleteSet(listId)
        Next
        ' Selection moves only if the deleted set was selected. Example: [Default, A, B]; deleting
        ' A at index 1 selects B, now at index 1; deleting B at index 2 selects index 0.
        If setToDelete.ListID = _selectedSetId Then
            If Sets.Count() - 1 >= wasActiveSetIndex Then
                SelectSet(Sets(wasActiveSetIndex).ListID)
            Else
                SelectSet(Sets(0).ListID)
            End If
        End If
        RaiseEvent updateMultiFileStats()
    End Sub

    Public Sub moveCurrentSet(ByVal up As Boolean)
        Changed = True
        ' Moves the selected set; WorkFiles move their current set the same way.
        Sets.moveSet(SelectedSet, up)
        For Each wf As WorkFile In _workfiles
            wf.moveCurrentSet(up)
        Next
        RaiseEvent updateMultiFileStats()
    End Sub

    Private Function getNewUnusedColor() As Color
        'Makes a list with all colors that are currently in use
        Dim usedColors As New List(Of Color)
        For Each localSet As CytoSet In Sets
            usedColors.Add(localSet.colorOfSet)
        Next

        ' The palette is restarted, so the earliest unused palette color is chosen.
        CytoSetDefaultColors.resetCounter()
        Dim newColor As Color
        Do
            newColor = CytoSetDefaultColors.getNextColor
        Loop While (usedColors.Contains(newColor) AndAlso newColor <> Color.Black)
        Return newColor
    End Function
    Private Function getNewSetName() As String
        Dim highestNumber As Integer = -1
        For Each localSet As CytoSet In Sets
            'If no other setnames start with "New Set" name the new set "New Set"
            If localSet.Name.StartsWith("New Set") And Not localSet.Name.Equals("New Set") Then
                Dim nr As Integer
                Int32.TryParse(localSet.Name.Substring(8), nr)
                highestNumber = Math.Max(nr, highestNumber)
            ElseIf localSet.Name.Equals("New Set") Then
                ' A plain "New Set" counts as number 1. Example: "New Set" and "New Set 3" give 3,
                ' so "New Set 4" is returned; only "New Set" gives "New Set 2".
                highestNumber = Math.Max(highestNumber, 1)
            End If
        Next

        If highestNumber = -1 Then
            Return String.Format("New Set")
        Else
            'We have found a highest number, we return that number+1
            Return String.Format("New Set {0}", highestNumber + 1)
        End If
    End Function

    Public Sub setSetVisibility(ByVal listId As Integer, ByVal visibility As Boolean)
        Changed = True
        Sets.FindSetById(listId).Visible = visibility
        For Each wf As WorkFile In _workfiles
            wf.setSetVisibility(listId, visibility)
        Next
        RaiseEvent updateMultiFileStats()
    End Sub
    Public Sub setSetColor(ByVal listId As Integer, ByVal newColor As Color)
        Changed = True
        Dim usedColors As New List(Of Color)
        For Each localSet As CytoSet In Sets
            usedColors.Add(localSet.colorOfSet)
        Next
        ' Do not assign the same colour twice
        If usedColors.Contains(newColor) Then
            Beep()
            Return
        End If
        Sets.FindSetById(listId).colorOfSet = newColor
        For Each wf As WorkFile In _workfiles
            wf.setSetColor(listId, newColor)
        Next
        RaiseEvent updateMultiFileStats()
    End Sub

    Public Sub setSetName(ByVal listId As Integer, ByVal newName As String)

        ' Nothing changes and no event is raised when the name is the same.
        If Sets.FindSetById(listId).Name <> newName Then
            Changed = True
            Sets.FindSetById(listId).Name = newName
            For Each wf As WorkFile In _workfiles
                wf.updateSetsNameChanged(listId, newName)
            Next
            RaiseEvent updateMultiFileStats()
        End If
    End Sub

    Public Sub updateImageFocusSets(lowerLimit As Single, upperLimit As Single)
        Changed = True
        ' The workspace's own sets are updated first, then each WorkFile's.
        ImageFocusSet.UpdateImageFocusSets(_sets, lowerLimit, upperLimit)
        For Each workfile As WorkFile In _workfiles
            workfile.updateImageFocusSets(lowerLimit, upperLimit)
        Next
    End Sub

    Public Sub SetExclusiveSetMode(ByVal value As Boolean)
        ' Writes _sets directly, so the sets list must already exist; Changed is not set.
        _sets.ExclusiveSets = value
        For Each wf As WorkFile In _workfiles
            wf.SetExclusiveSetMode(value)
        Next

        RaiseEvent updateMultiFileStats()
    End Sub


#Region "Gating"

    Public Sub updateGateDefinition(ByVal selectedSet As gateBasedSet, ByVal gate As Gate)
        Changed = True
        ' The workspace's sets change first, then each WorkFile applies the same gate.
        _sets.updateGateDefinition(selectedSet, gate)
        _workfiles.ForEach(Sub(workfile As WorkFile) workfile.updateGateDefinition(selectedSet, gate))
        RaiseEvent updateMultiFileStats()
    End Sub

    Public Sub deleteGate(ByVal selectedSet As gateBasedSet, ByVal xAxis As Axis, ByVal yAxis As Axis, ByVal silent As Boolean)
        Changed = True
        _sets.deleteGate(selectedSet, xAxis, yAxis)
        _workfiles.ForEach(Sub(wf As WorkFile) wf.deleteGate(selectedSet, xAxis, yAxis, silent))
        ' silent is passed to each WorkFile and also suppresses the statistics refresh.
        If silent = False Then
            RaiseEvent updateMultiFileStats()
        End If
    End Sub

    Public Sub addGateToSet(ByVal newGate As Gate)
        Changed = True
        ' The selected set must be a gateBasedSet, or the cast throws before any WorkFile is
        ' touched.
        CType(SelectedSet, gateBasedSet).addGate(newGate)
        _workfiles.ForEach(Sub(wf As WorkFile) wf.addGateToSet(newGate))
        RaiseEvent updateMultiFileStats()
    End Sub

#End Region

#End Region

#Region "Event handlers"
    ''' <summary>
    ''' Raised and lowered with Interlocked by loadFile and reloadFileAsync, polled by
    ''' updateAfterWorkfilesLoaded, and reset to 0 after deserialization.
    ''' </summary>
    Private fileLoadingCount As Integer
    ''' <summary>
    ''' Set by Close; Save and SaveAutoResume throw while it is true.
    ''' </summary>
    Private _isClosed As Boolean

#End Region

#Region " FileInfoColumn Variables "

    ''' <summary>
    ''' Serialized with the workspace; keyed by file-info column name.
    ''' </summary>
    Private _fileInfoColumnVisibility As New Dictionary(Of String, Boolean)
    ''' <summary>
    ''' Captured at construction and again after deserialization from the current thread;
    ''' DispatchPropertyChanged marshals events to it.
    ''' </summary>
    <NonSerialized()>
    Private _dispatcher As Windows.Threading.Dispatcher = Windows.Threading.Dispatcher.CurrentDispatcher

#End Region

    ''' <summary>
    ''' Pairs the serialized docking layout stream with a version stamp; CURRENT_VERSION is the
    ''' stamp for layouts written by this code, while Version holds the stamp a layout was created
    ''' with.
    ''' </summary>
    <Serializable> Private Class LayoutVersioned
        Public layout As New System.IO.MemoryStream()
        Public ReadOnly Property Version As Serializing.VersionTrackableClass = CURRENT_VERSION
        Public Shared ReadOnly CURRENT_VERSION As New Serializing.VersionTrackableClass(New Date(2017, 3, 23))
    End Class

End Class
