Imports SolraVik.Serializing
Imports SolraVik.Data
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.Analysis
Imports SolraVik.PlotSettings
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.Serialization
Imports SolraVik.CytoSettings
Imports System.Threading

''' <summary>
''' Stores all information of one workspace GUI
''' As we do not store all information about the workspace (GUI and layout, we have to rethink about which
''' information that we want to store (layout, settings, selections, etc, but only applicable for one 
''' workspace. Everything that we want an option to save or share has to be stored on a workspace level,
''' in order to be compatible with the old Cytoclus
''' </summary>
<Serializable()>
Public Class WorkFile
    ''' <summary>
    ''' One shared logger for the class, keyed by the declaring type found through reflection.
    ''' </summary>
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Version stamp serialized with the workfile, set by the field initializer.
    ''' </summary>
    Private _version As New VersionTrackableClass(New DateTime(2015, 11, 16))
    ''' <summary>
    ''' This workfile's own SetsList, rebuilt from the controller's sets in ReloadWorkFile and bound
    ''' to _datafile; DeleteAllSets replaces the whole instance.
    ''' </summary>
    Private _sets As SetsList
    ''' <summary>
    ''' Assigned from the value returned by WorkspaceController.addWorkfile once loading has run.
    ''' </summary>
    Private _ID As Integer

    ''' <summary>
    ''' An ID associated with the object that comes from a centralized ID creator (the WorkspaceController for the workfiles
    ''' this number could be used as long as no interest is shown in serializing the information.
    ''' if it is going to be serialized, it should be given to this object in its constructor.
    ''' </summary>
    Public ReadOnly Property ID As Integer
        Get
            Return _ID
        End Get
    End Property

    Private _titleID As Integer

    Public Property TitleID As Integer
        Get
            Return _titleID
        End Get
        Set(value As Integer)
            ' The tab is created in initGUI, so this setter needs initGUI to have run before it.
            _titleID = value
            _tab.updateTitleID()
        End Set
    End Property

    ''' <summary>
    ''' Nothing until initGUI has created the tab.
    ''' </summary>
    Public ReadOnly Property GUITab As DataFileTab
        Get
            Return _tab
        End Get
    End Property

    'Workfile GUI representation
    Private _noPulseViewerOpen As Boolean
    ''' <summary>
    ''' Serialized together with _noPulseViewerOpen; initMDIWindows reads both flags to decide
    ''' whether the GPS and pulse viewers are reopened.
    ''' </summary>
    Private _GPSViewerOpen As Boolean

    'GUI variables
    <NonSerialized()> _
    Private _pulsePlot As PulseMDIItem
    ''' <summary>
    ''' Window collections and viewer references are not serialized; initGUI recreates the lists and
    ''' initMDIWindows fills them from the controller's plot definitions.
    ''' </summary>
    <NonSerialized()> _
    Private _dot3DPlots As List(Of Plot3DMDIItem)
    <NonSerialized()> _
    Private _Cytograms As List(Of DotMDIItem)
    <NonSerialized()> _
    Private _histograms As List(Of HistMDIItem)
    <NonSerialized()> _
    Private _imageViewers As List(Of ImageMDIItem)
    <NonSerialized()> _
    Private _IIFSideViewer As IIFSideViewMDIItem
    <NonSerialized()> _
    Private _GPSPlot As GPSMDIItem
    <NonSerialized()> _
    Private _statsDataModel As StatisticsDataModel
    ''' <summary>
    ''' Cached particle object; only _selectedParticleID is persisted, and the selectedParticle
    ''' getter looks the particle up again when this is Nothing.
    ''' </summary>
    <NonSerialized()> _
    Private _selectedParticle As Particle
    <NonSerialized()> _
    Private _tab As DataFileTab
    <NonSerialized()> _
    Private _noAutoCrop As Boolean = False
    ''' <summary>
    ''' Supplied by loadFileAsync; the loading steps poll its token and return early, and
    ''' closeFromGUI cancels it.
    ''' </summary>
    <NonSerialized()> _
    Private _fileOpenerCancel As CancellationTokenSource
    ''' <summary>
    ''' Set only when processFile reaches its end without cancellation; until then
    ''' RecalculateParticleIndices and updateSetsIndicesChanged do nothing.
    ''' </summary>
    <NonSerialized>
    Private _finishedLoading As Boolean = False
    ''' <summary>
    ''' Set at the start of closeFromGUI and never cleared; it stops closeMe from closing the tab
    ''' again, makes RemoveMDIItems ignore window callbacks, and skips gate cleanup in
    ''' removeCytogram.
    ''' </summary>
    <NonSerialized>
    Private _datafileCloseActive As Boolean
    ''' <summary>
    ''' Created on a worker thread by loadFileAsync and dropped to Nothing by closeFromGUI.
    ''' </summary>
    <NonSerialized> _
    Private _datafile As DataFileWrapper

    ''' <summary>
    ''' Persisted form of the selection, written by the selectedParticle setter.
    ''' </summary>
    Private _selectedParticleID As Integer

    ''' <summary>
    ''' Holds particle IDs; List.Add accepts duplicates and List.Remove takes out only the first
    ''' match.
    ''' </summary>
    Private _markedParts As New List(Of Integer)

    ''' <summary>
    ''' Particle IDs of the open image windows, kept position-for-position with _imageViewers:
    ''' ShowIIFImage adds or overwrites at the same position and removeImageViewer removes the same
    ''' index from both lists.
    ''' </summary>
    Private _ImageMDIWindows As New List(Of Integer)

    ''' <summary>
    ''' Captured in setValuesOnSerializing and handed to the tab in loadGUI.
    ''' </summary>
    Private _avalonLayoutVersioned As LayoutVersioned

    ''' <summary>
    ''' Wraps a layout stream together with the version it was written under.
    ''' </summary>
    <Serializable()>
    Public Class LayoutVersioned
        Public layout As New IO.MemoryStream()
        Public ReadOnly Property Version As VersionTrackableClass
        Public Shared ReadOnly CURRENT_VERSION As New VersionTrackableClass(New DateTime(2017, 3, 23))

        Public Sub New()
            MyBase.New()
            ' The read-only auto-property can only be assigned here, so each new wrapper carries
            ' CURRENT_VERSION.
            Version = CURRENT_VERSION
        End Sub
    End Class

    Private _fileName As String
    Private _workspaceController As WorkspaceController

    ''' <summary>
    ''' True while a removal started by the controller is running; each removal method saves the old
    ''' value, sets it from fromController and restores it in Finally, so nested removals get the
    ''' outer value back.
    ''' </summary>
    Private _closeFromWorkSpaceControllerActive As Boolean = False
    ''' <summary>
    ''' Set by marking changes and by removal of 3D and GPS plots.
    ''' </summary>
    Public Property Changed As Boolean

    ''' <summary>
    ''' Only records the path; the datafile is opened later by loadFileAsync and the GUI is built by
    ''' initGUI.
    ''' </summary>
    Public Sub New(ByVal datafilePath As String)
        _fileName = datafilePath
    End Sub

    Public ReadOnly Property NoAutoCrop As Boolean
        Get
            Return _noAutoCrop
        End Get
    End Property

    Public Sub SetStatisticsDataModel(ByVal statDM As StatisticsDataModel)
        _statsDataModel = statDM
    End Sub

    Public Sub ResetSetStatisticsDataModel()
        _statsDataModel = Nothing
    End Sub

    Public ReadOnly Property FileName As String
        Get
            Return _fileName
        End Get
    End Property

    Public ReadOnly Property WorkspaceController As WorkspaceController
        Get
            Return _workspaceController
        End Get
    End Property

    ''' <summary>
    ''' Synchronous counterpart of LoadWorkFileAsync; the workfile is registered and given its ID
    ''' even when ReloadWorkFile returned early because of cancellation.
    ''' </summary>
    Public Sub LoadWorkFile(ByVal workspaceController As WorkspaceController)
        _workspaceController = workspaceController

        ReloadWorkFile()
        _ID = _workspaceController.addWorkfile(Me)
    End Sub

    Public Sub ReloadWorkFile()


        ' Relies on loadFileAsync having stored _fileOpenerCancel and created _datafile first.
        If _fileOpenerCancel.Token.IsCancellationRequested Then
            Return
        End If

        ' Applies settings and sets _finishedLoading, which the recalculation at the end depends
        ' on.
        processFile()

        _tab.reportLoadProgress(95, "Loading sets")

        _sets = New SetsList
        ' The exclusive-sets mode is copied from the controller before any set is added, because
        ' exclusive recalculation depends on it.
        _sets.ExclusiveSets = _workspaceController.Sets.ExclusiveSets

        ' Two passes: the first creates every set as a shell bound to this datafile, so the second
        ' can resolve combined and OR subsets by ListID whatever order the sets come in, e.g. a
        ' combined set listed before both of its subsets.
        For Each set_ In _workspaceController.Sets
            If _fileOpenerCancel.Token.IsCancellationRequested Then
                Exit Sub
            End If
            AddBasicSetInfo(set_)
        Next

        For Each set_ In _workspaceController.Sets
            If _fileOpenerCancel.Token.IsCancellationRequested Then
                Exit Sub
            End If
            CompleteAddSet(set_)
        Next

        ' Does nothing if processFile was cancelled before setting _finishedLoading.
        RecalculateParticleIndices()

        _tab.reportLoadProgress(100, "Done")
    End Sub




    ''' <summary>
    ''' Copies user settings into the datafile before any particle data is used: channel
    ''' visualisation mode, particle reducer amount (or -1 when the reducer is disabled), and the
    ''' core-speed and beam-width override switches; override values are written only when their
    ''' switch is on.
    ''' </summary>
    Private Sub processFile()
        _datafile.CytoSettings.setChannelVisualisationMode(My.Settings.ChannelViz)

        If My.Settings.EnableParticleReducer Then
            _datafile.ParticleReducer = My.Settings.ParticleReducerAmount
        Else
            _datafile.ParticleReducer = -1
        End If

        _datafile.CytoSettings.EnableOverrideSampleCoreSpeed = My.Settings.EnableOverrideCorespeed
        If My.Settings.EnableOverrideCorespeed Then
            _datafile.CytoSettings.OverrideSampleCoreSpeed = My.Settings.OverrideCoreSpeed
        End If

        _datafile.CytoSettings.EnableOverrideBeamWidth = My.Settings.EnableOverrideBeamwidth

        If My.Settings.EnableOverrideBeamwidth Then
            _datafile.CytoSettings.OverrideLaserBeamWidth = My.Settings.OverrideBeamWidth
        End If

        _tab.reportLoadProgress(30, "File loaded")

        ' A cancelled load returns before _finishedLoading is set, so later recalculation stays
        ' switched off.
        If _fileOpenerCancel.Token.IsCancellationRequested Then
            Return
        End If

        'Force filling of all variables before starting using the file
        If _datafile.SplittedParticles.Length > 0 Then
            _tab.reportLoadProgress(30, "Loading particles")
            If _fileOpenerCancel.Token.IsCancellationRequested Then
                Return
            End If


            Dim particleCopy As Particle = _datafile.SplittedParticles(0)
            Dim chanDataCopy = particleCopy.ChannelData
            Dim aantal As Integer = chanDataCopy.Length

            Dim nr As Integer = _datafile.SplittedParticles.Length

            Dim nrPars As Integer = ParticleHandling.Channel.ChannelData.ParameterNames.Length

            _tab.reportLoadProgress(35, "Calculating parameters...")
        End If

        ' A file with zero split particles skips the block above but still counts as finished.
        _finishedLoading = True
    End Sub

    Public ReadOnly Property FinishedLoading As Boolean
        Get
            Return _finishedLoading
        End Get
    End Property

    Public Function checkDatafileExists() As Boolean
        Return My.Computer.FileSystem.FileExists(_fileName)
    End Function

    ''' <summary>
    ''' Must run before loading starts, since progress reports go to _tab, and before any window is
    ''' added to these lists.
    ''' </summary>
    Public Sub initGUI()
        _dot3DPlots = New List(Of Plot3DMDIItem)

        _Cytograms = New List(Of DotMDIItem)
        _histograms = New List(Of HistMDIItem)
        _imageViewers = New List(Of ImageMDIItem)
        _tab = New DataFileTab(Me)
    End Sub

    ''' <summary>
    ''' Order matters: the tab is initialized, the windows are created, and only then is the saved
    ''' layout applied to the windows that now exist.
    ''' </summary>
    Public Sub loadGUI()
        _tab.Initialize()
        initMDIWindows()

        _tab.loadLayout(_avalonLayoutVersioned)

    End Sub

    <OnSerializing()>
    Private Sub setValuesOnSerializing(context As StreamingContext)

        ' When the controller asks for a cleared layout, Nothing is stored, and loadGUI later
        ' passes Nothing to loadLayout.
        If (_workspaceController.ClearLayout) Then
            _avalonLayoutVersioned = Nothing
        Else
            Dim temp As New LayoutVersioned
            ' The layout is read from the live tab at serialization time, so the tab must exist.
            temp.layout = _tab.saveLayout()
            _avalonLayoutVersioned = temp

        End If


    End Sub

    Public ReadOnly Property DatafileCloseActive As Boolean
        Get
            Return _datafileCloseActive
        End Get
    End Property

    Public Sub SelectTab()
        _tab.SelectTab()
    End Sub

    ''' <summary>
    ''' Closes everything for this file. The flag is set first so the close callbacks that reach
    ''' RemoveMDIItems and closeMe do nothing. Every window is removed with fromController True, so
    ''' it closes itself without calling back into the controller. Then the load is cancelled, the
    ''' workfile is unregistered, the IIF side viewer is deinitialized and the datafile is released.
    ''' </summary>
    Public Sub closeFromGUI()

        'In case of cancel, cancel it immediately
        _datafileCloseActive = True

        'First remove all plots
        removePulsePlot(_pulsePlot, True)

        'Remove all opened plot windows
        While _Cytograms.Count > 0
            ' Each call removes the item from _Cytograms, so taking index 0 until the list is
            ' empty ends the loop; with the close flag set, gate cleanup is skipped.
            removeCytogram(_Cytograms(0), True)
        End While

        While _histograms.Count > 0
            removeHistogram(_histograms(0), True)
        End While

        While _imageViewers.Count > 0
            removeImageViewer(_imageViewers(0), True)
        End While

        While _dot3DPlots.Count > 0
            remove3DPlot(_dot3DPlots(0), True)
        End While

        ' Also called when no GPS plot is open: Nothing matches Nothing, so no exception is
        ' thrown, only the open flag is cleared and the inner block is skipped; the pulse-plot
        ' call above behaves the same.
        removeGPSPlot(_GPSPlot, True)
        If _fileOpenerCancel IsNot Nothing Then
            _fileOpenerCancel.Cancel()
        End If


        If _workspaceController IsNot Nothing Then
            _workspaceController.removeWorkfile(Me)
        End If

        If _IIFSideViewer IsNot Nothing Then
            _IIFSideViewer.DeInit()
        End If

        _datafile = Nothing

    End Sub

    ''' <summary>
    ''' Closes the tab unless closeFromGUI is already running, so the two close paths do not start
    ''' each other.
    ''' </summary>
    Public Sub closeMe()

        If Not _datafileCloseActive Then
            _tab.CloseMe()
        End If
    End Sub

    Public ReadOnly Property Datafile As DataFileWrapper
        Get
            Return _datafile
        End Get
    End Property

    ''' <summary>
    ''' Change of bitmap export setting loosing all cropped images, thus invalidate all image croppings.
    ''' </summary>
    Public Sub InvalidateAllCroppedImages()
        ' Only particles that have images are cleared; the side viewer then drops the images it
        ' shows.
        For Each particle In _datafile.SplittedParticlesWithImages
            particle.ImageHandling.ClearProcessedImage()
        Next

        If _IIFSideViewer IsNot Nothing Then
            _IIFSideViewer.InvalidateAllImages()
        End If
    End Sub

    ''' <summary>
    ''' Two sources: if the IIF parameters carry XML, CC3WorkspaceReader converts it and each
    ''' gate-based set it returns is wrapped in a new gateBasedSet and registered; otherwise the
    ''' single cc4set is wrapped and registered.
    ''' </summary>
    Public Sub addIIFParameters()
        'Check if there is some XML information in the IIF parameters, if so, convert it to sets info
        If Datafile.MeasurementSettings.IIFParameters.xml IsNot Nothing Then

            Dim CC3Reader As New SolraVik.Data.Analysis.CC3WorkspaceReader(Datafile)

            For i As Integer = 0 To CC3Reader.Workspace.Sets.Count - 1
                Dim CC3Set As SolraVik.Data.Analysis.CytoSet = CC3Reader.Workspace.Sets(i)
                If CC3Set IsNot Nothing Then
                    ' Nothing entries and sets of other types are skipped.
                    If TypeOf CC3Set Is gateBasedSet Then
                        Dim gateBasedSet As New SolraVik.Data.Analysis.gateBasedSet(CC3Set)
                        _workspaceController.addIIFParametersSet(gateBasedSet)
                    End If
                End If

            Next


        Else
            Dim gateBasedSet As New SolraVik.Data.Analysis.gateBasedSet(Datafile.MeasurementSettings.IIFParameters.cc4set)
            _workspaceController.addIIFParametersSet(gateBasedSet)
        End If

    End Sub

    ''' <summary>
    ''' Returns one list per entry of idArray, in the same order, naming the sets that contain that
    ''' particle ID. The loop starts at index 1, so the set at index 0 is never included, and image
    ''' sets are excluded. Each set's IDs are sorted so that every lookup is a binary search; for
    ''' example, IDs {7,3,9} sort to {3,7,9}, and idArray {9,4} gives the set to the first entry
    ''' only. An empty idArray returns an empty list.
    ''' </summary>
    Public Function getSetsOfParticlesIIF(ByVal idArray As Integer()) As List(Of List(Of CytoSet))

        Dim setListOfEachParticle As List(Of List(Of CytoSet)) = New List(Of List(Of CytoSet))
        'Init
        For i As Integer = 0 To idArray.Count - 1
            setListOfEachParticle.Add(New List(Of CytoSet))
        Next

        For i As Integer = 1 To Sets.Count - 1
            If Sets(i).type <> cytoSetType.image Then
                Dim IDs As Integer() = Sets(i).ParticleIDs
                Array.Sort(IDs)

                For j As Integer = 0 To idArray.Count - 1
                    If Array.BinarySearch(IDs, idArray(j)) >= 0 Then
                        setListOfEachParticle(j).Add(Sets(i))
                    End If
                Next
            End If

        Next

        Return setListOfEachParticle
    End Function

    ''' <summary>
    ''' Lazily finds the particle by the persisted ID, then keeps the selection inside the selected
    ''' set. If the particle is missing, or the set's indices are known and do not contain its
    ''' index, the first particle of the set is chosen. An empty set gives Nothing, and Nothing
    ''' indices leave the current particle as it is. Example: indices {12,40} and a selected
    ''' particle with index 7 give SplittedParticles(12).
    ''' </summary>
    Public Property selectedParticle As Particle
        Get
            If _selectedParticle Is Nothing Then
                _selectedParticle = Datafile.getParticleByID(_selectedParticleID)
            End If

            Dim partIndices() As Integer = SelectedSet.ParticleIndices

            ' Updated selected particle to be the first particle of the selected set, if it is part of it
            If _selectedParticle Is Nothing OrElse _
                    (partIndices IsNot Nothing AndAlso Not partIndices.Contains(_selectedParticle.Index)) Then
                If partIndices IsNot Nothing AndAlso partIndices.Count > 0 Then
                    _selectedParticle = _datafile.SplittedParticles(partIndices(0))
                Else
                    _selectedParticle = Nothing
                End If
            End If

            Return _selectedParticle
        End Get
        Set(value As Particle)
            ' The ID is stored so the selection survives serialization; the value passed in must
            ' not be Nothing.
            _selectedParticle = value
            _selectedParticleID = _selectedParticle.ID
        End Set
    End Property

    Public ReadOnly Property MarkedParts As List(Of Integer)
        Get
            Return _markedParts
        End Get
    End Property

    ''' <summary>
    ''' Returns the same list instance as MarkedParts, not a copy.
    ''' </summary>
    Public ReadOnly Property markedParticlesIDs As List(Of Integer)
        Get
            Return MarkedParts
        End Get
    End Property

    Public Function isMarked(ByVal ID As Integer) As Boolean
        Return MarkedParts.Contains(ID)
    End Function

    ''' <summary>
    ''' Wired to the pulse viewer's particleMarked event; every cytogram redraws its fixed dots
    ''' after the change.
    ''' </summary>
    Public Sub addMarkedParticle(ByVal ID As Integer)
        Changed = True
        MarkedParts.Add(ID)
        plotAllFixedDots()
    End Sub

    ''' <summary>
    ''' An ID that is not marked causes a beep and no redraw, but Changed is still set.
    ''' </summary>
    Public Sub removeMarkedParticle(ByVal index As Integer)
        Changed = True
        If Not MarkedParts.Remove(index) Then
            Beep()
        Else
            plotAllFixedDots()
        End If
    End Sub

    Private Sub plotAllFixedDots()
        For Each plot In _Cytograms
            plot.Viewer.plotFixedDots()
        Next
    End Sub

    Public Sub removeAllMarkedParticles()
        Changed = True

        MarkedParts.Clear()
        plotAllFixedDots()
    End Sub

    ''' <summary>
    ''' Rebuilds windows in a fixed order: pulse plot unless it was closed, cytograms, their caches,
    ''' 3D plots, histograms, image windows from the saved particle IDs, the GPS plot if it was
    ''' open, and finally the IIF side viewer.
    ''' </summary>
    Public Sub initMDIWindows()
        If Not _noPulseViewerOpen Then
            addPulsePlot()

        End If
        For Each cytogramDef In WorkspaceController.Cytograms
            addCytogram(cytogramDef, True)
        Next

        'Initializing the cache of all loaded cytograms
        If _Cytograms IsNot Nothing Then
            ' Cache building runs per cytogram in parallel, so the order between viewers is not
            ' fixed.
            Parallel.ForEach(_Cytograms, Sub(currentCytoGram)
                                             currentCytoGram.Viewer.InitCache()
                                         End Sub)
        End If

        For Each cytogramDef In WorkspaceController.Cytograms3D
            add3DPlot(cytogramDef)
        Next

        For Each histDef In WorkspaceController.Histograms
            addHistogram(histDef)
        Next

        ' Recreated here if the stored list is Nothing.
        If _ImageMDIWindows Is Nothing Then
            _ImageMDIWindows = New List(Of Integer)
        End If

        ' ShowIIFImage appends to _ImageMDIWindows again, so the saved IDs are copied and the list
        ' cleared first; enumerating the original while it grows would throw. Repeated IDs only
        ' beep in ShowIIFImage.
        Dim MDIWindowsCopy As List(Of Integer) = New List(Of Integer)(_ImageMDIWindows)
        _ImageMDIWindows.Clear()
        For Each particleID As Integer In MDIWindowsCopy
            ShowIIFImage(_datafile.getParticleByID(particleID), True)
        Next

        If _GPSViewerOpen Then
            addGPSPlot()
        End If
        addIIFSideViewer()
    End Sub

    ''' <summary>
    ''' Builds a new list on every call in the order side viewer, cytograms, 3D plots, histograms,
    ''' image viewers, pulse plot, GPS plot; changing the returned list does not touch the fields.
    ''' </summary>
    Public ReadOnly Property MDIItems As List(Of WorkspaceMDIItem)
        Get
            Dim res As New List(Of WorkspaceMDIItem)
            If _IIFSideViewer IsNot Nothing Then
                res.Add(_IIFSideViewer)
            End If
            res.AddRange(_Cytograms)
            res.AddRange(_dot3DPlots)
            res.AddRange(_histograms)
            res.AddRange(_imageViewers)
            If _pulsePlot IsNot Nothing Then
                res.Add(_pulsePlot)
            End If
            If _GPSPlot IsNot Nothing Then
                res.Add(_GPSPlot)
            End If
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Full refresh of every window, then of the statistics model if one is set.
    ''' </summary>
    Public Sub updateAll()
        For Each f In MDIItems
            f.updateAll()
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateAll()
        End If
    End Sub

    Public Sub updateParticleSelected(ByVal src As UpdateOrigin)
        For Each f In MDIItems
            f.updateParticleSelected(src)
        Next
    End Sub

    ''' <summary>
    ''' The rename is made on this workfile's own set copy, found by ListID, before the windows are
    ''' told.
    ''' </summary>
    Public Sub updateSetsNameChanged(ByVal listId As Integer, ByVal newName As String)

        _sets.FindSetById(listId).Name = newName

        For Each f In MDIItems
            f.updateSetsNameChanged()
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateSetsNameChanged()
        End If
    End Sub

    Public Sub updateSetsVisibleChanged()
        For Each f In MDIItems
            f.updateSetsVisibleChanged()
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateSetsVisibleChanged()
        End If
    End Sub

    ''' <summary>
    ''' Index changes during loading are not broadcast; ReloadWorkFile finishes with its own
    ''' recalculation.
    ''' </summary>
    Public Sub updateSetsIndicesChanged()

        'if not finished loading, leave this function
        If Not _finishedLoading Then
            Exit Sub
        End If

        For Each f As WorkspaceMDIItem In MDIItems
            f.updateSetsIndicesChanged()
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateSetsIndicesChanged()
        End If
    End Sub

    Public Sub updateSetsColorChange()
        For Each f In MDIItems
            f.updateSetsColorChange()
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateSetsColorChange()
        End If
    End Sub

    Public Sub updateActiveSetChanged()
        For Each f In MDIItems
            f.updateActiveSetChanged()
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateActiveSetChanged()
        End If
    End Sub

    ''' <summary>
    ''' Skips the window that caused the change; passing Nothing, as updateImageFocusSets does,
    ''' updates every window.
    ''' </summary>
    Public Sub updateActiveSetChanged(ByVal caller As WorkspaceMDIItem)
        For Each f In MDIItems
            If f IsNot caller Then
                f.updateActiveSetChanged()
            End If
        Next

        If _statsDataModel IsNot Nothing Then
            _statsDataModel.updateActiveSetChanged()
        End If
    End Sub

    ''' <summary>
    ''' Called when a window is closed from the GUI; the window removes itself with fromController
    ''' False unless a full close or a controller-started removal is already under way, which
    ''' prevents removing it twice.
    ''' </summary>
    Public Sub RemoveMDIItems(ByVal f As WorkspaceMDIItem)
        If Not (_datafileCloseActive Or _closeFromWorkSpaceControllerActive) Then
            f.RemoveYourself(Me, False)
        End If
    End Sub

    ''' <summary>
    ''' Only one pulse plot exists; marking, unmarking and selection events are wired before the
    ''' window is placed in the tab, and the closed flag is cleared even when a plot is already
    ''' open.
    ''' </summary>
    Public Sub addPulsePlot()
        If _pulsePlot Is Nothing Then
            _pulsePlot = New PulseMDIItem(Me)
            AddHandler _pulsePlot.Viewer.particleMarked, AddressOf addMarkedParticle
            AddHandler _pulsePlot.Viewer.particleUnMarked, AddressOf removeMarkedParticle
            AddHandler PulsePlot.Viewer.particleChanged, New ctrlPartViewPort.particleChangedEventHandler(AddressOf pulseplot_ParticleSelected_handle)

            _tab.injectMDIParent(_pulsePlot, False)
        End If
        _noPulseViewerOpen = False
    End Sub

    Public ReadOnly Property PulsePlot As PulseMDIItem
        Get
            Return _pulsePlot
        End Get
    End Property

    ''' <summary>
    ''' The RemoveMe overloads let each window type call back here and be routed to its own removal
    ''' method.
    ''' </summary>
    Public Sub RemoveMe(ByVal pulsePlot As PulseMDIItem, fromController As Boolean)
        removePulsePlot(pulsePlot, fromController)
    End Sub

    ''' <summary>
    ''' The instance passed in must be the current pulse plot; Nothing is accepted when none is open
    ''' and then only sets the closed flag.
    ''' </summary>
    Public Sub removePulsePlot(ByVal pulsePlot As PulseMDIItem, fromController As Boolean)
        If pulsePlot IsNot _pulsePlot Then
            Throw New Exception("Internal error: Pulseplot addresses do not match!")
        End If

        _noPulseViewerOpen = True

        If _pulsePlot IsNot Nothing Then
            ' The field is cleared before the event handlers are detached and the window is
            ' closed.
            _pulsePlot = Nothing
            RemoveHandler pulsePlot.Viewer.particleMarked, AddressOf addMarkedParticle
            RemoveHandler pulsePlot.Viewer.particleUnMarked, AddressOf removeMarkedParticle
            RemoveHandler pulsePlot.Viewer.particleChanged, New ctrlPartViewPort.particleChangedEventHandler(AddressOf pulseplot_ParticleSelected_handle)

            'Remove this control from the GUI
            Dim _closeFromWorkSpaceControllerActiveBefore As Boolean = _closeFromWorkSpaceControllerActive
            _closeFromWorkSpaceControllerActive = fromController
            Try
                ' When the window started the removal, the controller is told; when the controller
                ' started it, the window is closed directly. DeInit runs in both cases.
                If Not fromController Then
                    _workspaceController.removePulsePlot()
                Else
                    pulsePlot.CloseMe()
                End If
                pulsePlot.DeInit()
            Finally
                _closeFromWorkSpaceControllerActive = _closeFromWorkSpaceControllerActiveBefore
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The index points into SplittedParticles; clicks on particles outside the selected set are
    ''' ignored.
    ''' </summary>
    Private Sub dotplotParticleSelected_handle(ByVal particleIndex As Integer)
        If SelectedSet.ParticleIndices.Contains(particleIndex) Then
            selectedParticle = _datafile.SplittedParticles(particleIndex)

            updateParticleSelected(UpdateOrigin.DotPlot)
        End If
    End Sub

    ''' <summary>
    ''' Accepts the particle only if the selected set contains it, then tells the windows that the
    ''' change came from the pulse plot.
    ''' </summary>
    Private Sub pulseplot_ParticleSelected_handle(ByVal p As Particle)
        If SelectedSet.Particles.Contains(p) Then
            selectedParticle = p
            updateParticleSelected(UpdateOrigin.PulsePlot)
        End If
    End Sub

    Public Sub importNoPulseViewerOpen()
        _noPulseViewerOpen = True
    End Sub

    Public ReadOnly Property Cytograms As List(Of DotMDIItem)
        Get
            Return _Cytograms
        End Get
    End Property

    ''' <summary>
    ''' Two exact definition names select special cytogram subclasses; any other name gives a plain
    ''' DotMDIItem built from the definition.
    ''' </summary>
    Public Sub addCytogram(ByVal def As DotPlotDefinition, ByVal doNotPlot As Boolean)
        Dim dotmdiitem As DotMDIItem
        If def.Name = "Total  FWS L - Total  FWS R" Then
            dotmdiitem = New AlignMDIItem(Me)
        ElseIf def.Name = "Maximum [mV] FWS L - Maximum [mV] FWS R" Then
            dotmdiitem = New ImageFocusMDIItem(Me)
        Else
            dotmdiitem = New DotMDIItem(Me, def)
        End If

        _Cytograms.Add(dotmdiitem)
        ' Gate and set requests from the viewer go straight to the controller, while particle
        ' clicks stay in this workfile.
        AddHandler dotmdiitem.Viewer.requestNewSet, AddressOf _
            _workspaceController.addNewGateBasedSet
        AddHandler dotmdiitem.Viewer.particleClicked, AddressOf _
            dotplotParticleSelected_handle
        AddHandler dotmdiitem.Viewer.newGateDrawn, AddressOf _
            _workspaceController.addGateToSet
        AddHandler dotmdiitem.Viewer.gateDeleted, AddressOf _
            _workspaceController.deleteGate

        AddHandler dotmdiitem.Viewer.updateGateDefinition, AddressOf _
            _workspaceController.updateGateDefinition

        ' IDs come from the list count, so they start at 1; reCountCytogramIDs renumbers them 1 to
        ' n after removals.
        dotmdiitem.ID = _Cytograms.Count

        _tab.injectMDIParent(dotmdiitem, False)

    End Sub

    Public Sub RemoveMe(plot As DotMDIItem, fromController As Boolean)
        removeCytogram(plot, fromController)
    End Sub


    ''' <summary>
    ''' Unhooks the viewer events, then, unless the whole file is closing, deletes gates that
    ''' belonged only to this plot's axes and recalculates set indices before closing the window.
    ''' </summary>
    Private Sub removeCytogram(ByVal plot As DotMDIItem, fromController As Boolean)

        'First remove all dot plot connections to this form
        _Cytograms.Remove(plot)
        RemoveHandler plot.Viewer.requestNewSet, AddressOf _
            _workspaceController.addNewGateBasedSet
        RemoveHandler plot.Viewer.particleClicked, AddressOf _
            dotplotParticleSelected_handle
        RemoveHandler plot.Viewer.newGateDrawn, AddressOf _
            _workspaceController.addGateToSet
        RemoveHandler plot.Viewer.gateDeleted, AddressOf _
            _workspaceController.deleteGate
        RemoveHandler plot.Viewer.updateGateDefinition, AddressOf _
            _workspaceController.updateGateDefinition

        If Not _datafileCloseActive Then
            'Check if we need to delete some gates as well
            Dim gatesToDelete As List(Of IGate) =
                FindAllAffectedGates(plot.Viewer.xAxis, plot.Viewer.yAxis).FindAll(Function(g)
                                                                                       ' Keeps only gates whose axis pair is not shown by a
                                                                                       ' remaining cytogram; this plot has already left
                                                                                       ' _Cytograms, so another cytogram on the same axes
                                                                                       ' keeps the gates.
                                                                                       Return Not _Cytograms.Any(
                                                                                           Function(
                                                                                               dp As DotMDIItem) g.
                                                                                               HasAxis(
                                                                                                   dp.Viewer.
                                                                                                       xAxis,
                                                                                                   dp.Viewer.
                                                                                                       yAxis))
                                                                                   End Function)

            For Each gate In gatesToDelete
                For i As Integer = 0 To Sets.Count - 1
                    ' For each affected gate, deleteGate is asked silently for every gate-based
                    ' set on this plot's axes; one recalculation follows after all deletions.
                    If Sets(i).type = cytoSetType.gateBased Then
                        Dim gateBasedSet As gateBasedSet = Sets(i)
                        _workspaceController.deleteGate(gateBasedSet, plot.Viewer.xAxis, plot.Viewer.yAxis, True)
                    End If
                Next
            Next

            ' Recalculates once and broadcasts after all silent deletions.
            RecalculateParticleIndices()
            updateSetsIndicesChanged()
        End If

        'Finally remove the DotMDIItem from the GUI
        'Remove from GUI
        Dim _closeFromWorkSpaceControllerActiveBefore As Boolean = _closeFromWorkSpaceControllerActive
        _closeFromWorkSpaceControllerActive = fromController
        Try
            ' Same removal direction rule as removePulsePlot: tell the controller when the window
            ' started the removal, otherwise close the window.
            If Not fromController Then
                _workspaceController.removeCytogram(plot.Viewer.Definition)
            Else
                plot.CloseMe()
            End If
            plot.DeInit()
        Finally
            _closeFromWorkSpaceControllerActive = _closeFromWorkSpaceControllerActiveBefore
        End Try


    End Sub

    ''' <summary>
    ''' Setting IDs of all plot to 1..n 
    ''' </summary>
    Public Sub reCountCytogramIDs()
        ' The dictionary maps each old ID to its new 1-based position so the tab can relabel
        ' windows; e.g. IDs 2 and 5 become 1 and 2. Dictionary.Add throws if two items share an
        ' old ID.
        Dim dict As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To _Cytograms.Count - 1
            dict.Add(_Cytograms.Item(i).ID, i + 1)
            _Cytograms.Item(i).ID = i + 1
        Next

        _tab.setPlotIDs(Of DotMDI)(dict)

    End Sub

    ''' <summary>
    ''' Same renumbering as reCountCytogramIDs, for histograms.
    ''' </summary>
    Public Sub reCountHistIDs()
        Dim dict As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To _histograms.Count - 1
            dict.Add(_histograms.Item(i).ID, i + 1)
            _histograms.Item(i).ID = i + 1
        Next

        _tab.setPlotIDs(Of HistMDI)(dict)
    End Sub

    ''' <summary>
    ''' Same renumbering, for 3D plots.
    ''' </summary>
    Public Sub reCount3DPlotIDs()
        Dim dict As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To _dot3DPlots.Count - 1
            dict.Add(_dot3DPlots.Item(i).ID, i + 1)
            _dot3DPlots.Item(i).ID = i + 1
        Next

        _tab.setPlotIDs(Of Plot3DMDI)(dict)
    End Sub

    ''' <summary>
    ''' Same renumbering, for image viewers.
    ''' </summary>
    Public Sub reCountImageViewerIDs()
        Dim dict As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To _imageViewers.Count - 1
            dict.Add(_imageViewers(i).ID, i + 1)
            _imageViewers(i).ID = i + 1
        Next

        _tab.setPlotIDs(Of ImageMDIItem)(dict)
    End Sub

    ''' <summary>
    ''' Collects gates on the given axis pair from every gate-based set; one set can contribute
    ''' several gates and the result can be empty.
    ''' </summary>
    Public Function FindAllAffectedGates(ByVal xAxis As Axis, ByVal yAxis As Axis) As List(Of IGate)
        Dim fgates As New List(Of IGate)

        For i As Integer = 0 To Sets.Count - 1
            If Sets(i).type = cytoSetType.gateBased Then

                Dim gateBasedSet As gateBasedSet = DirectCast(Sets(i), gateBasedSet)

                For Each gate As IGate In gateBasedSet.allGates
                    If gate.HasAxis(xAxis, yAxis) Then
                        fgates.Add(gate)
                    End If
                Next
            End If
        Next


        Return fgates
    End Function

    ''' <summary>
    ''' Matches the plot by both axes; because the loop does not stop, the last matching cytogram is
    ''' the one removed. An unmatched definition does nothing.
    ''' </summary>
    Public Sub removeCytogram(ByVal def As DotPlotDefinition)
        Dim Cytogram As DotMDIItem = Nothing
        For Each currentCytogram As DotMDIItem In _Cytograms
            If currentCytogram.Viewer.Definition.xAxis = def.xAxis And currentCytogram.Viewer.Definition.yAxis = _
                  def.yAxis Then
                Cytogram = currentCytogram
            End If
        Next

        'Remove the cytogram
        If Cytogram IsNot Nothing Then
            removeCytogram(Cytogram, True)
        End If
    End Sub

    ''' <summary>
    ''' Each cytogram previews a copy of the set bound to this workfile's datafile, so an
    ''' uncommitted set can be shown without changing _sets.
    ''' </summary>
    Public Sub previewSet(ByVal tmpSet As CytoSet)
        Dim tmpsetCopy As CytoSet = CreateTempSetCopy(tmpSet, _sets, _datafile)

        For Each Cytogram As DotMDIItem In Cytograms
            Cytogram.Viewer.Previewset(tmpsetCopy)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds a set for this datafile recursively: a set already committed under the same ListID
    ''' is reused, combined and OR sets are rebuilt from copies of their parts, and any other set is
    ''' cloned and rebound. Exact type comparison sends subclasses to the clone branch. Example: a
    ''' new combined set whose Set1 has committed ListID 4 reuses that set and clones Set2.
    ''' </summary>
    Private Function CreateTempSetCopy(ByVal tmpSet As CytoSet, ByVal sets As SetsList, datafile As DataFileWrapper) As CytoSet
        Dim commitedSet As CytoSet = sets.FindSetById(tmpSet.ListID)
        If commitedSet IsNot Nothing Then 'Ignore all active sets that are already checked in
            Return commitedSet
        ElseIf tmpSet.GetType = GetType(combinedSet) Then
            Dim cSet As combinedSet = tmpSet

            Dim set1Copy As CytoSet = CreateTempSetCopy(cSet.Set1, sets, datafile)
            Dim set2Copy As CytoSet = CreateTempSetCopy(cSet.Set2, sets, datafile)

            Return New combinedSet(cSet.Name, cSet.colorOfSet, set1Copy, set2Copy, cSet.GateCombination, _
                                   datafile, cSet.ListID, cSet.Visible)
        ElseIf tmpSet.GetType = GetType(OrSet) Then
            Dim orSet As OrSet = tmpSet

            Dim setList As List(Of CytoSet) = New List(Of CytoSet)
            For Each setMember As CytoSet In orSet.SetList
                setList.Add(CreateTempSetCopy(setMember, sets, datafile))
            Next

            Return New OrSet(orSet.Name, orSet.colorOfSet, setList, datafile, orSet.AutoSet)
        Else
            Dim result As CytoSet = tmpSet.Clone()
            result.datafile = datafile

            Return result
        End If
    End Function

    ''' <summary>
    ''' The definition is applied through init before the plot is listed, numbered from the count
    ''' and placed in the tab.
    ''' </summary>
    Public Sub add3DPlot(ByVal def As DotPlot3DDefinition)
        Dim Plot3D As New Plot3DMDIItem(Me)
        Plot3D.init(def)
        _dot3DPlots.Add(Plot3D)

        Plot3D.ID = _dot3DPlots.Count

        _tab.injectMDIParent(Plot3D, False)
    End Sub

    Public Sub RemoveMe(ByVal plot As Plot3DMDIItem, fromController As Boolean)
        remove3DPlot(plot, fromController)
    End Sub

    ''' <summary>
    ''' Same removal direction rule as the other window types, with Changed set as well.
    ''' </summary>
    Private Sub remove3DPlot(ByVal plot As Plot3DMDIItem, fromController As Boolean)
        Changed = True

        _dot3DPlots.Remove(plot)

        'Remove this control from the GUI
        Dim _closeFromWorkSpaceControllerActiveBefore As Boolean = _closeFromWorkSpaceControllerActive
        _closeFromWorkSpaceControllerActive = fromController
        Try
            If Not fromController Then
                _workspaceController.remove3DPlot(plot.Definition)
            Else
                plot.CloseMe()
            End If
            plot.DeInit()
        Finally
            _closeFromWorkSpaceControllerActive = _closeFromWorkSpaceControllerActiveBefore
        End Try

    End Sub

    ''' <summary>
    ''' Matches all three axes and stops at the first match.
    ''' </summary>
    Public Sub remove3DPlot(ByVal def As DotPlot3DDefinition)
        Dim plot3D As Plot3DMDIItem = Nothing
        For Each currentPlot As Plot3DMDIItem In _dot3DPlots
            If currentPlot.Definition.xAxis = def.xAxis And currentPlot.Definition.yAxis = def.yAxis And _
                    currentPlot.Definition.zAxis = def.zAxis Then

                plot3D = currentPlot
                Exit For
            End If
        Next

        'Remove the plot
        If plot3D IsNot Nothing Then
            remove3DPlot(plot3D, True)
        End If

    End Sub

    ''' <summary>
    ''' Every 3D plot with the same definition GUID receives the new definition.
    ''' </summary>
    Public Sub update3DDefinitions(ByVal def As DotPlot3DDefinition)
        For index As Integer = 0 To _dot3DPlots.Count - 1
            If _dot3DPlots.Item(index).Definition.GUID = def.GUID Then
                _dot3DPlots.Item(index).update3DDefinitions(def)
            End If
        Next
    End Sub

    Public ReadOnly Property Histograms As List(Of HistMDIItem)
        Get
            Return _histograms
        End Get
    End Property

    ''' <summary>
    ''' The histogram is replotted after it is placed in the tab.
    ''' </summary>
    Public Sub addHistogram(ByVal def As HistPlotDefinition)
        Dim hist As New HistMDIItem(Me, def)

        _histograms.Add(hist)

        hist.ID = _histograms.Count

        _tab.injectMDIParent(hist, False)

        'Replot after loading the layout as a quick fix
        hist.rePlot()
    End Sub

    Public Sub RemoveMe(plot As HistMDIItem, fromController As Boolean)
        removeHistogram(plot, fromController)
    End Sub

    Private Sub removeHistogram(ByVal plot As HistMDIItem, fromController As Boolean)
        _histograms.Remove(plot)

        'Remove from GUI
        Dim _closeFromWorkSpaceControllerActiveBefore As Boolean = _closeFromWorkSpaceControllerActive
        _closeFromWorkSpaceControllerActive = fromController
        Try
            If Not fromController Then
                _workspaceController.removeHistogram(plot.Viewer.Definition)
            Else
                plot.CloseMe()
            End If
            plot.DeInit()
        Finally
            _closeFromWorkSpaceControllerActive = _closeFromWorkSpaceControllerActiveBefore
        End Try
    End Sub

    ''' <summary>
    ''' Matches by axis; the last matching histogram is removed.
    ''' </summary>
    Public Sub removeHistogram(ByVal def As HistPlotDefinition)
        Dim hist As HistMDIItem = Nothing
        For Each currentHist As HistMDIItem In _histograms
            If currentHist.Viewer.Definition.Axis = def.Axis Then
                hist = currentHist
            End If
        Next

        'Remove the histogram
        If hist IsNot Nothing Then
            removeHistogram(hist, True)
        End If
    End Sub

    ''' <summary>
    ''' Created only when none exists and the datafile has imaged particles; unlike the other
    ''' windows it is injected with the flag set to True.
    ''' </summary>
    Public Sub addIIFSideViewer()
        If _IIFSideViewer Is Nothing And _datafile.SplittedParticlesWithImages.Length > 0 Then
            _IIFSideViewer = New IIFSideViewMDIItem(Me)

            _tab.injectMDIParent(_IIFSideViewer, True)
        End If
    End Sub

    Public ReadOnly Property IIFSideViewer As IIFSideViewMDIItem
        Get
            Return _IIFSideViewer
        End Get
    End Property

    Public ReadOnly Property ImageViewers As List(Of ImageMDIItem)
        Get
            Return _imageViewers
        End Get
    End Property

    ''' <summary>
    ''' Returns the smallest positive ID not in use; e.g. IDs 1, 2 and 4 give 3.
    ''' </summary>
    Private Function FindNewImageViewerId() As Integer
        Dim currentId As Integer = 1
        While _imageViewers.Exists(Function(vw) vw.ID = currentId)
            currentId += 1
        End While
        Return currentId

    End Function

    ''' <summary>
    ''' A particle already shown in a window beeps and is skipped. With addNew, or when no window is
    ''' open, a new window is created; otherwise the last window switches to the new particle and
    ''' its entry in _ImageMDIWindows is overwritten at the same position.
    ''' </summary>
    Public Sub ShowIIFImage(ByVal particle As ImagedParticle, ByVal addNew As Boolean)

        If _imageViewers.Exists(Function(v) v.ParticleID = particle.ID) Then
            Beep()
            Return
        End If

        If addNew OrElse _imageViewers.Count = 0 Then
            Dim imageMDI As New ImageMDIItem(Me, particle)
            imageMDI.ID = FindNewImageViewerId()

            _imageViewers.Add(imageMDI)

            _tab.injectMDIParent(imageMDI, False)
            _ImageMDIWindows.Add(particle.ID)
            Return

        End If

        _imageViewers(_imageViewers.Count - 1).SetNewParticle(particle)
        _ImageMDIWindows(_imageViewers.Count - 1) = particle.ID

    End Sub

    Public Sub RemoveMe(ByVal imviewer As ImageMDIItem, fromController As Boolean)
        removeImageViewer(imviewer, fromController)
    End Sub

    ''' <summary>
    ''' Removing by index keeps _ImageMDIWindows aligned with _imageViewers; unlike the other window
    ''' types, the controller is not told.
    ''' </summary>
    Private Sub removeImageViewer(ByVal imviewer As ImageMDIItem, fromController As Boolean)
        Dim index As Integer = _imageViewers.IndexOf(imviewer)
        _ImageMDIWindows.RemoveAt(index)
        _imageViewers.RemoveAt(index)

        If fromController Then
            imviewer.CloseMe()
        End If

        imviewer.DeInit()
    End Sub

    ''' <summary>
    ''' True for the window that ShowIIFImage reuses when addNew is False.
    ''' </summary>
    Public Function IsLastImageViewer(ByVal imviewer As ImageMDIItem) As Boolean
        Return _imageViewers.Count > 0 AndAlso imviewer Is _imageViewers(_imageViewers.Count - 1)
    End Function

    Public ReadOnly Property GPSPlot As GPSMDIItem
        Get
            Return _GPSPlot
        End Get
    End Property

    ''' <summary>
    ''' Only one GPS plot exists; the open flag is set even if one was already open.
    ''' </summary>
    Public Sub addGPSPlot()
        If _GPSPlot Is Nothing Then
            _GPSPlot = New GPSMDIItem(Me)

            _tab.injectMDIParent(_GPSPlot, False)
        End If

        _GPSViewerOpen = True
    End Sub

    Public Sub RemoveMe(ByVal plot As GPSMDIItem, fromController As Boolean)
        removeGPSPlot(plot, fromController)
    End Sub

    ''' <summary>
    ''' The instance must match the current GPS plot; with none open, Nothing passes the check and
    ''' only the flag is cleared.
    ''' </summary>
    Public Sub removeGPSPlot(ByVal plot As GPSMDIItem, fromController As Boolean)
        If plot IsNot _GPSPlot Then
            Throw New Exception("Internal error: iifViewer addresses do not match!")
        End If
        _GPSViewerOpen = False

        If _GPSPlot IsNot Nothing Then
            Changed = True
            _GPSPlot = Nothing

            'Remove this control from the GUI
            Dim _closeFromWorkSpaceControllerActiveBefore As Boolean = _closeFromWorkSpaceControllerActive
            _closeFromWorkSpaceControllerActive = fromController
            Try
                If Not fromController Then
                    _workspaceController.removeGPSPlot()
                Else
                    plot.CloseMe()
                End If
                plot.DeInit()
            Finally
                _closeFromWorkSpaceControllerActive = _closeFromWorkSpaceControllerActiveBefore
            End Try
        End If
    End Sub

    Public ReadOnly Property Sets As SetsList
        Get
            Return _sets
        End Get
    End Property

    ''' <summary>
    ''' Maps the controller's selected set to this workfile's copy by ListID; gives Nothing before
    ''' the sets have been built.
    ''' </summary>
    Public ReadOnly Property SelectedSet As CytoSet
        Get
            If Sets IsNot Nothing Then
                Return Sets.FindSetById(WorkspaceController.SelectedSet.ListID)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' First pass of set copying: creates a set of the same type bound to _datafile. Image sets
    ''' become an ImageFocusSet copy when possible and an AllImagesSet otherwise. Combined and OR
    ''' sets are created without subsets, and index-based or unknown types throw.
    ''' </summary>
    Private Sub AddBasicSetInfo(ByVal s As CytoSet)
        If s.type = cytoSetType.image Then
            Dim ifSet As ImageFocusSet = TryCast(s, ImageFocusSet)
            If ifSet IsNot Nothing Then
                _sets.Add(New ImageFocusSet(ifSet, _datafile))
            Else
                _sets.Add(New AllImagesSet(_datafile, s.ListID, s.Visible))
            End If
        ElseIf s.type = cytoSetType.Successfullycroppedimages Then
            _sets.Add(New SuccessFullyCroppedImagesSet(_datafile, s.ListID, s.Visible))

        ElseIf s.type = cytoSetType.FailedCropImages Then
            _sets.Add(New FailedCropImagesSet(_datafile, s.ListID, s.Visible))

        ElseIf s.type = cytoSetType.unAssigned Then
            ' The unassigned set receives the current list; RecalculateParticleIndices assigns
            ' allSets again, since DeleteAllSets replaces the list.
            _sets.Add(New UnassignedParticlesSet(_sets, s.colorOfSet, _datafile, s.ListID, s.Visible))

        ElseIf s.type = cytoSetType.Default Then
            _sets.Add(New DefaultSet(_datafile, s.colorOfSet, s.ListID, s.Visible))

        ElseIf s.type = cytoSetType.gateBased Then
            _sets.Add(New gateBasedSet(_datafile, s))

        ElseIf s.type = cytoSetType.combined Then
            Dim cSet As combinedSet = DirectCast(s, combinedSet)

            'Only add set, let the subsets added from other sets
            _sets.Add(New combinedSet(cSet.Name, cSet.colorOfSet, Nothing, Nothing, cSet.GateCombination, _datafile, s.ListID, s.Visible))
        ElseIf s.type = cytoSetType.OrSet Then
            Dim orSet As OrSet = TryCast(s, OrSet)

            _sets.Add(New OrSet(orSet.Name, orSet.colorOfSet, New List(Of CytoSet), _datafile, orSet.AutoSet, s.ListID, s.Visible))
        ElseIf s.type = cytoSetType.index Then
            Throw New NotImplementedException("Index based sets currently not supported")
        Else
            Throw New NotImplementedException("Gate type unknown")
        End If

    End Sub

    ''' <summary>
    ''' Second pass: sets of simple types need nothing more, while combined and OR sets get their
    ''' subsets, looked up in _sets by ListID so they point at this workfile's copies.
    ''' </summary>
    Private Sub CompleteAddSet(ByVal srcSet As CytoSet)
        If srcSet.type = cytoSetType.image OrElse srcSet.type = cytoSetType.Default OrElse _
              srcSet.type = cytoSetType.Successfullycroppedimages OrElse
              srcSet.type = cytoSetType.FailedCropImages OrElse
              srcSet.type = cytoSetType.unAssigned OrElse
              srcSet.type = cytoSetType.gateBased Then
            'skip all subsets, already added in autoset
        ElseIf srcSet.type = cytoSetType.combined Then
            Dim cSet As combinedSet = DirectCast(srcSet, combinedSet)

            Dim currentSet As combinedSet = DirectCast(_sets.FindSetById(cSet.ListID), combinedSet)
            Dim set1Copy As CytoSet = _sets.FindSetById(cSet.Set1.ListID)
            Dim set2Copy As CytoSet = _sets.FindSetById(cSet.Set2.ListID)


            currentSet.UpdateSubSets(set1Copy, set2Copy)

        ElseIf srcSet.type = cytoSetType.OrSet Then
            Dim orSet As OrSet = TryCast(srcSet, OrSet)
            Dim orSetList As List(Of CytoSet) = orSet.SetList
            Dim currentSet As OrSet = DirectCast(_sets.FindSetById(orSet.ListID), OrSet)

            ' Update all sub sets

            currentSet.UpdateSets(orSetList.Select(Function(incSet As CytoSet) _sets.FindSetById(incSet.ListID)).ToList())

        ElseIf srcSet.type = cytoSetType.index Then
            Throw New NotImplementedException("Index based sets currently not supported")
        Else
            Throw New NotImplementedException("Gate type unknown")
        End If


    End Sub

    ''' <summary>
    ''' Same two-pass copy as ReloadWorkFile, adding to the existing sets; the exclusive mode is
    ''' overwritten, and cytogram caches are cleared before recalculation.
    ''' </summary>
    Public Sub AddSetList(ByVal setList As SetsList)
        _sets.ExclusiveSets = setList.ExclusiveSets
        For Each cytoSet As CytoSet In setList
            AddBasicSetInfo(cytoSet)
        Next
        For Each cytoSet As CytoSet In setList
            CompleteAddSet(cytoSet)
        Next

        For Each Cytogram As DotMDIItem In _Cytograms
            Cytogram.Viewer.ClearCache()
        Next

        RecalculateParticleIndices()
    End Sub

    ''' <summary>
    ''' For a single set; CompleteAddSet finds subsets only if they are already in _sets.
    ''' </summary>
    Public Sub addSet(ByVal s As CytoSet)
        AddBasicSetInfo(s)
        CompleteAddSet(s)
        RecalculateParticleIndices()
    End Sub

    Public Sub DeleteAllSets()
        ' Only the set with ListID 0 is kept. The list instance is replaced, so references to
        ' the old list no longer see changes: the 3D plots are handed the new one.
        Dim DefaultSet As CytoSet = _sets.FindSetById(0)
        Dim exclusiveSets As Boolean = _sets.ExclusiveSets

        _sets = New SetsList
        _sets.ExclusiveSets = exclusiveSets
        _sets.Add(DefaultSet)

        ' Caches are cleared completely here, whereas deleteSet prunes them per deleted set.
        For Each Cytogram As DotMDIItem In _Cytograms
            Cytogram.Viewer.ClearCache()
        Next
        For Each plot As Plot3DMDIItem In _dot3DPlots
            plot.Viewer.Sets = _sets
        Next

        RecalculateParticleIndices()
    End Sub

    ''' <summary>
    ''' In exclusive mode, removing a set affects the sets after it, so gate-based sets are
    ''' invalidated before recalculation.
    ''' </summary>
    Public Sub deleteSet(ByVal listId As Integer)
        Dim currentSet As CytoSet = Sets.FindSetById(listId)
        Sets.Remove(currentSet)

        For Each Cytogram As DotMDIItem In _Cytograms
            Cytogram.Viewer.RemoveDeletedSetsFromCache(Sets)
        Next

        If _sets.ExclusiveSets Then
            _sets.InvalidateGatebasedSets()
        End If
        RecalculateParticleIndices()
    End Sub

    ''' <summary>
    ''' In exclusive mode the list order decides which set a particle falls into, so a move
    ''' invalidates gate-based sets and recalculates.
    ''' </summary>
    Public Sub moveCurrentSet(ByVal up As Boolean)
        _sets.moveSet(SelectedSet, up)

        If _sets.ExclusiveSets Then
            _sets.InvalidateGatebasedSets()
        End If
        RecalculateParticleIndices()

        updateSetsIndicesChanged()
    End Sub

    Public Sub setSetVisibility(ByVal listId As Integer, ByVal visibility As Boolean)
        Sets.FindSetById(listId).Visible = visibility
        updateSetsVisibleChanged()
    End Sub

    Public Sub setSetColor(ByVal listId As Integer, ByVal newColor As Drawing.Color)
        Sets.FindSetById(listId).colorOfSet = newColor
        updateSetsColorChange()
    End Sub

    ''' <summary>
    ''' Recalculates in a fixed order: gate-based sets, then exclusive indices, then combined, OR
    ''' and unassigned sets that build on them, then cytogram caches; at the end every set is marked
    ''' valid again. Does nothing before loading has finished.
    ''' </summary>
    Private Sub RecalculateParticleIndices()
        If Not _finishedLoading Then
            Exit Sub
        End If

        ' In exclusive mode, once one gate-based set is invalid, every later gate-based set is
        ' marked invalid; e.g. A valid, B invalid, C valid leaves A unchanged and marks C invalid.
        If Sets.ExclusiveSets Then
            Dim foundInvalidExclusiveSet As Boolean = False
            For Each cytoSet As CytoSet In Sets
                Dim gbs As gateBasedSet = TryCast(cytoSet, gateBasedSet)

                If gbs IsNot Nothing Then
                    If Not foundInvalidExclusiveSet Then
                        foundInvalidExclusiveSet = gbs.Invalid
                    Else
                        gbs.Invalid = True
                    End If


                End If
            Next
        End If

        ' Gate-based sets are recalculated in parallel, so there is no order among them at this
        ' stage.
        Parallel.ForEach(Sets, Sub(currentSet As CytoSet)
                                   If currentSet.type = cytoSetType.gateBased Then
                                       currentSet.RecalculateParticleIndices()
                                   End If
                               End Sub)

        If Sets.ExclusiveSets Then


            ' Sequential on purpose: each gate-based set receives the index arrays of every
            ' earlier gate-based set in list order, and its own result is appended afterwards.
            Dim invalidExclusiveSets As New List(Of Integer())
            For Each cytoSet As CytoSet In Sets
                Dim gbs As gateBasedSet = TryCast(cytoSet, gateBasedSet)
                If gbs IsNot Nothing Then
                    gbs.CalculateExclusiveParticleIndices(invalidExclusiveSets)
                    invalidExclusiveSets.Add(gbs.ParticleIndices)
                End If
            Next


        End If

        ' Combined, OR and unassigned sets come after the gate-based results they depend on; the
        ' unassigned set is given the current list first.
        For Each cytoSet As CytoSet In Sets

            Select Case cytoSet.type
                Case cytoSetType.combined, cytoSetType.OrSet
                    cytoSet.RecalculateParticleIndices()
                Case cytoSetType.unAssigned
                    DirectCast(cytoSet, UnassignedParticlesSet).allSets = Sets
                    cytoSet.RecalculateParticleIndices()
            End Select
        Next

        'Preproces all Cytograms
        Parallel.ForEach(_Cytograms,
                            Sub(currentCytoGram As DotMDIItem)
                                currentCytoGram.Viewer.RecalculateCache()
                            End Sub)

        ' Clears the flags set above and by the invalidation calls.
        For Each currentSet In Sets
            currentSet.Invalid = False
        Next
    End Sub

    ''' <summary>
    ''' A mode change invalidates every gate-based set, recalculates and then broadcasts.
    ''' </summary>
    Public Sub SetExclusiveSetMode(ByVal value As Boolean)
        _sets.ExclusiveSets = value
        _sets.InvalidateGatebasedSets()

        RecalculateParticleIndices()

        updateSetsIndicesChanged()

    End Sub

    ''' <summary>
    ''' The list updates the gate, then indices are recalculated and broadcast.
    ''' </summary>
    Public Sub updateGateDefinition(ByVal selectedSet As gateBasedSet, ByVal gate As Gate)
        _sets.updateGateDefinition(selectedSet, gate)

        RecalculateParticleIndices()

        updateSetsIndicesChanged()
    End Sub

    ''' <summary>
    ''' Limits are applied to the image focus sets before recalculation, and to the cytograms after
    ''' it, followed by index and active-set broadcasts to every window.
    ''' </summary>
    Public Sub updateImageFocusSets(ByVal lowerLimit As Single, ByVal upperLimit As Single)
        ImageFocusSet.UpdateImageFocusSets(_sets, lowerLimit, upperLimit)

        RecalculateParticleIndices()
        ImageFocusMDIItem.UpdateLimits(_Cytograms, lowerLimit, upperLimit)
        updateSetsIndicesChanged()
        updateActiveSetChanged(Nothing)
    End Sub

    ''' <summary>
    ''' Sets are matched by Name, not by ListID; silent skips the recalculation so a caller can
    ''' batch several deletions.
    ''' </summary>
    Public Sub deleteGate(ByVal thisSet As CytoSet, ByVal xAxis As Axis, ByVal yAxis As Axis, ByVal silent As Boolean)
        For Each set_ In _sets
            If thisSet.Name = set_.Name Then
                DirectCast(set_, gateBasedSet).deleteGate(xAxis, yAxis)
                If Not silent Then
                    RecalculateParticleIndices()
                    updateSetsIndicesChanged()
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' The selected set must be gate-based; DirectCast throws for any other type.
    ''' </summary>
    Public Sub addGateToSet(ByVal newGate As Gate)
        DirectCast(SelectedSet, gateBasedSet).addGate(newGate)
        RecalculateParticleIndices()
        updateSetsIndicesChanged()
    End Sub

#Region "async methods"

    ''' <summary>
    ''' Loads the file asynchronously and finishes automatically
    ''' </summary>
    Public Async Function loadFileAsync(fileOpenerCancel As CancellationTokenSource) As Task
        ' The cancellation source is stored before the worker starts so the later loading steps
        ' can poll it. On failure the source is cancelled and a message box shows the error text;
        ' the progress report runs either way.
        _fileOpenerCancel = fileOpenerCancel
        Await Task.Run(Sub()
                           Try
                               _datafile = New DataFileWrapper(_fileName, False)
                               ' The spike-filter switch from the user settings is copied onto the
                               ' new wrapper.
                               _datafile.EnableEawagFiltering = My.Settings.EnableAlterelIISpikeFilter
                           Catch ex As Exception
                               _fileOpenerCancel.Cancel()
                               MsgBox("The file could not be loaded due to the following error: " & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "If this error occurs frequently, please contact DalreNia for support.", MsgBoxStyle.OkOnly, "Error opening file")
                           End Try
                           _tab.reportLoadProgress(10, "Loading...")
                       End Sub)
    End Function

    ''' <summary>
    ''' Loads the workfile asynchronously and finishes automatically
    ''' </summary>
    Public Async Function LoadWorkFileAsync(workspaceController As WorkspaceController) As Task
        ' Same steps as LoadWorkFile, run on a thread-pool thread; registration and the ID follow
        ' the reload.
        Await Task.Run(Sub()
                           _workspaceController = workspaceController
                           ReloadWorkFile()
                           _ID = _workspaceController.addWorkfile(Me)
                       End Sub)
    End Function
#End Region

End Class
