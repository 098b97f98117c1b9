' Presents one loaded data file as a closable AvalonDock document tab whose content is this
' control, with an inner docking manager (_plotPanelDM) that arranges plot windows in columns and
' keeps side panels on its right edge. The constructor wires events and sets the outer document's
' title and ContentId. Initialize then fills the diagnostics, notes, sensor, statistics and
' file-info views from the WorkFile, and plot windows arrive later through injectMDIParent.
' saveLayout and loadLayout round-trip the inner layout as XML, after which handlers and field
' references are relinked by title and ContentId. Closing the tab stops the icon blink, tells the
' WorkFile to close and disposes the WinForms hosts.
Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.AvalonDock.Layout.Serialization
Imports System.Threading
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Forms.Integration
Imports SolraVik.Data
Imports System.Windows.Media.Imaging


Public Class DataFileTab
    Inherits UserControl

    ''' <summary>
    ''' Supplies data, file name and ID for title and ContentId; cleared in CloseFromGUI, and
    ''' Initialize checks it for Nothing while updateTitleID and setAvalonContentID dereference it
    ''' directly.
    ''' </summary>
    Private _workFile As WorkFile

    ''' <summary>
    ''' The outer tab shown in the main docking manager; reconnectAvalonDoc may replace it with the
    ''' instance created by a reloaded layout.
    ''' </summary>
    Private WithEvents _layoutDocument As New LayoutDocument

    ''' <summary>
    ''' Doubles as the maximize state: Nothing means no plot is maximized, otherwise it is the
    ''' plot's own host whose WinForms child now lives in _maximizedFormHost.
    ''' </summary>
    Private maximizedControlHost As WindowsFormsHost = Nothing

    Public ReadOnly Property LayoutDoc As LayoutDocument
        Get
            Return _layoutDocument
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run first because the named elements used below are created by it;
    ''' a double-click on the plot panel reaches both handlers registered for that event.
    ''' </summary>
    Public Sub New(wf As WorkFile)
        ' This call is required by the designer.
        InitializeComponent()
        _workFile = wf

        ' wf <--> doc
        AddHandler _layoutDocument.Closing, AddressOf CloseFromGUI

        AddHandler _plotPanelDM.MouseDoubleClick, AddressOf ReleaseRightSideMDIwindowFocus
        AddHandler _plotPanelDM.MouseDoubleClick, AddressOf toggleMaximizeMDIwindow
        AddHandler _maximizedFormTitle.MouseDoubleClick, AddressOf toggleMaximizeMDIwindow

        setAvalonSubDocker()

    End Sub

    ''' <summary>
    ''' Acts only when the double-click came from a TextBlock named "title"; it deactivates the
    ''' active plot content and marks the event handled.
    ''' </summary>
    Public Sub ReleaseRightSideMDIwindowFocus(sender As Object, eventArgs As RoutedEventArgs)

        Dim t As TextBlock = TryCast(eventArgs.OriginalSource, TextBlock)
        If t IsNot Nothing Then
            If t.Name = "title" Then
                'deactivate the winform in the WPF application
                _plotPanelDM.Layout.ActiveContent.IsActive = False
                eventArgs.Handled = True
            End If
        End If

    End Sub


    ''' <summary>
    ''' Moves the active plot's WinForms control into the overlay host to show it full size, and
    ''' moves it back on the next call; which way it goes depends only on maximizedControlHost.
    ''' </summary>
    Private Sub toggleMaximizeMDIwindow(sender As Object, e As MouseButtonEventArgs)
        'Make sure the activeContent is a WindowsFormsHost. Check types in an increasing order of stiffness of the test.
        'Below the actual double-click event is deactivated: no propagation to avalonDock.switchDockActivateFirstAnchorable() (which may disable the click event)


        'Get the child-control of the Host
        Dim child As System.Windows.Forms.Control = Nothing

        ' Entering maximize: find the host of the active plot, trying DotMDI, then PulseMDI, then
        ' HistMDI; any other active content leaves everything unchanged and the event unhandled.
        If maximizedControlHost Is Nothing Then

            Dim dd As DotMDI = TryCast(_plotPanelDM.ActiveContent, DotMDI)
            If dd IsNot Nothing Then
                maximizedControlHost = dd._host
                GoTo done

            Else
                Dim ad As PulseMDI = TryCast(_plotPanelDM.ActiveContent, PulseMDI)
                If ad IsNot Nothing Then
                    maximizedControlHost = ad._host
                    GoTo done
                Else

                    Dim cd As HistMDI = TryCast(_plotPanelDM.ActiveContent, HistMDI)
                    If cd Is Nothing Then
                        Exit Sub
                    Else
                        maximizedControlHost = cd._host
                    End If
                End If
            End If

done:
            ' A WinForms control can sit in only one host, so the original host is emptied before
            ' the control is given to _maximizedFormHost.
            child = maximizedControlHost.Child
            ' Remove the child control from the original WindowsFormsHost
            maximizedControlHost.Child = Nothing
            'Append this child-control to the control inside the Popup-control, that is used for maximizing the window                     
            _maximizedFormHost.Child = child

            _maximizedFormTitle.Content = _plotPanelDM.Layout.ActiveContent.Title
            ' Floating is blocked while maximized and re-enabled on restore, so the content cannot
            ' leave the panel while its control is held by the overlay.
            _plotPanelDM.Layout.ActiveContent.CanFloat = False
            _maximizeOverlay.Visibility = Windows.Visibility.Visible

            _plotPanelDM.Visibility = Windows.Visibility.Collapsed
        Else
            'recover form
            child = _maximizedFormHost.Child
            'recover the reference to the winForm that was overwritten by the window-maximalisation
            _maximizedFormHost.Child = Nothing
            ' Restore puts the control back into the host remembered at maximize time, then clears
            ' that reference so the next double-click maximizes again.
            maximizedControlHost.Child = child
            maximizedControlHost = Nothing

            _plotPanelDM.Layout.ActiveContent.CanFloat = True
            _plotPanelDM.Visibility = Windows.Visibility.Visible
            _maximizeOverlay.Visibility = Windows.Visibility.Collapsed
        End If
        ' Marking the event handled keeps the double-click from travelling further up to the
        ' docking manager.
        e.Handled = True
    End Sub


    ''' <summary>
    ''' Side panels become auto-hide tabs on the right edge; everything else becomes a closable plot
    ''' window in the column layout.
    ''' </summary>
    Public Sub injectMDIParent(f As WorkspaceMDIItem, rightSideAnchorable As Boolean)
        If rightSideAnchorable Then
            addRightSideAutohideMDIItem(f)
        Else
            addMDIWindow(f)
        End If
    End Sub


    ''' <summary>
    ''' Re-run after loadLayout so the outer document again shows this control with the current
    ''' title and ContentId.
    ''' </summary>
    Public Sub setAvalonSubDocker()

        _layoutDocument.Content = Me
        updateTitleID()
        setAvalonContentID()
        _layoutDocument.CanClose = True
    End Sub

    Public Sub updateTitleID()
        ' For TitleID 3 and file name C:\data\run.dat the title becomes "3: run".
        _layoutDocument.Title = _workFile.TitleID & ": " & IO.Path.GetFileNameWithoutExtension(_workFile.FileName)
    End Sub


    ''' <summary>
    ''' The GUI is rendered in a second step with respect to the creation of this control.
    ''' Therefore initialization can only be completed after the control is instantiated.
    ''' </summary>
    Public Sub Initialize()
        ' Nothing is filled without a work file; each view's DataContext below must already be the
        ' matching view-model type, or CType throws InvalidCastException.
        If _workFile IsNot Nothing Then

            'Fill the objects
            _diagnostics.Initialize(_workFile.Datafile)
            ' A failed diagnostics check starts blinking the diagnostics panel icon.
            If Not _diagnostics.isOk Then
                DiagIconBlink()
            End If

            _notes.Initialize(_workFile.Datafile, _workFile.FileName)

            'set the sensor-views:
            CType(_sensorsTemperatureView.DataContext, TemperatureViewModel).DataModel.SetDataFileWrapper(_workFile.Datafile)
            CType(_sensorsPressureView.DataContext, PressureViewModel).DataModel.SetDataFileWrapper(_workFile.Datafile)
            CType(_sensorsEnergyView.DataContext, EnergyViewModel).DataModel.SetDataFileWrapper(_workFile.Datafile)
            CType(_sensorsConcentrationView.DataContext, ConcentrationViewModel).DataModel.SetDataFileWrapper(_workFile.Datafile)
            CType(_sensorsSamplePumpView.DataContext, SamplePumpViewModel).DataModel.SetDataFileWrapper(_workFile.Datafile)
            CType(_sensorsBackgroundLevelsView.DataContext, BackgroundLevelsViewModel).DataModel.SetDataFileWrapper(_workFile.Datafile)

            'fill the stats-form
            CType(_statsWpf.DataContext, StatisticsViewModel).DataModel.SetDataFileWrapper(_workFile)

            'some fileinfo
            CType(_fileInfoWpf.DataContext, FileInfoViewModel).DataModel.SetDataFileWrapper(_workFile.FileName, _workFile.Datafile, _workFile.WorkspaceController)
        End If

    End Sub
    ''' <summary>
    ''' Created anew by each DiagIconBlink call and cancelled in CloseFromGUI to stop the blink
    ''' loop.
    ''' </summary>
    Private _tokenSource As CancellationTokenSource
    Private _cancelBlinky As CancellationToken
    Private Sub DiagIconBlink()


        _tokenSource = New CancellationTokenSource()
        _cancelBlinky = _tokenSource.Token

        'Not of realy use, as the workfilemanager/window/tab is created before DataFileWrapper is created
        'The Task can be reached before all wpf components are completed -> therefore a veryspecific type of
        'safeguarded Invoke on the GUI is used: Me.Dispatcher.BeginInvoke. This Invoke will not raise an exception
        'when he object no longer exists.
        Dim t As Task = Task.Run(Sub()
                                     ' Runs i = 0 to 100 with one second between steps, about 101
                                     ' seconds in all; odd i picks the red icon and even i the
                                     ' normal one, so i = 100 ends on the normal icon.
                                     For i = 0 To 100
                                         Thread.Sleep(1000)
                                         ' Cancellation is checked only after each sleep, so the
                                         ' loop can take up to another second to stop after the
                                         ' tab closes.
                                         If _cancelBlinky.IsCancellationRequested Then
                                             Exit For
                                         End If

                                         ' The icon is a UI element, so the change is queued on
                                         ' the control's dispatcher instead of being made from the
                                         ' pool thread.
                                         Me.Dispatcher.BeginInvoke(Sub()
                                                                       If i Mod 2 Then
                                                                           diagnosticsPanel.IconSource = New BitmapImage(New Uri("icons/Security-Warning-Shield-icon-red.png", UriKind.Relative))
                                                                       Else
                                                                           diagnosticsPanel.IconSource = New BitmapImage(New Uri("icons/Security-Warning-Shield-icon.png", UriKind.Relative))
                                                                       End If
                                                                   End Sub)

                                     Next
                                 End Sub, _cancelBlinky)


    End Sub

    ''' <summary>
    ''' Swaps the loading overlay for the plot panel once loading is done.
    ''' </summary>
    Public Sub hideLoadLayout()
        _loadOverlay.Visibility = Windows.Visibility.Collapsed
        _plotPanelDM.Visibility = Windows.Visibility.Visible
    End Sub

    ''' <summary>
    ''' Can be called from a loading thread because the update is queued on the dispatcher; i
    ''' becomes the progress bar value and s the label text.
    ''' </summary>
    Public Sub reportLoadProgress(i As Integer, s As String)
        Me.Dispatcher.BeginInvoke(Sub()
                                      _progressBar.Value = i
                                      _progressLabel.Content = s
                                  End Sub)
    End Sub
    ''' <summary>
    ''' Each side item gets its own anchor group, cannot be closed or hidden, and uses its text as
    ''' ContentId, which reconnectSideTabs matches after a layout reload.
    ''' </summary>
    Public Sub addRightSideAutohideMDIItem(f As WorkspaceMDIItem)

        Dim anch As New LayoutAnchorable()

        anch.Title = f.Text
        anch.ContentId = f.Text
        anch.CanClose = False
        anch.CanHide = False
        anch.CanAutoHide = True
        anch.Content = f.WPFControl
        anch.IconSource = f.IconSource
        anch.AutoHideMinWidth = 50
        anch.AutoHideWidth = 300


        Dim rightSideTab As New LayoutAnchorGroup()
        rightSideTab.Children.Add(anch)
        _rightSidePanel.Children.Add(rightSideTab)

    End Sub


    ''' <summary>
    ''' Links closing both ways: closing the anchorable calls f.Close, and f raising CloseMeEvent
    ''' closes the anchorable through CloseMDIWindow.
    ''' </summary>
    Public Sub addMDIWindow(f As WorkspaceMDIItem)
        Dim anch As New LayoutAnchorable()
        'Trap close event to do book-keeping
        AddHandler anch.Closing, AddressOf f.Close
        AddHandler f.CloseMeEvent, AddressOf CloseMDIWindow

        anch.Title = f.Text
        ' For a window text "Dot plot 1" the ContentId is "plot_Dot plot 1_id"; setPlotIDs
        ' rebuilds it the same way.
        anch.ContentId = "plot_" & f.Text & "_id"
        anch.CanClose = True
        anch.CanHide = False

        ' Only the window titled "Particle viewer" may be auto-hidden.
        If f.Text = "Particle viewer" Then anch.CanAutoHide = True Else anch.CanAutoHide = False
        anch.Content = f.WPFControl


        Dim p As New LayoutAnchorablePane()
        p.Children.Add(anch)

        ' A negative column index means a new vertical column is started for this window;
        ' otherwise it joins the column findColumn chose.
        Dim columnID As Integer = findColumn()
        If columnID < 0 Then
            Dim newpanelGroup As New LayoutAnchorablePaneGroup()
            newpanelGroup.Orientation = System.Windows.Controls.Orientation.Vertical
            newpanelGroup.Children.Add(p)

            _plotPanel.Children.Add(newpanelGroup)

            ' The column panel is attached to the layout root only on the first window, while it
            ' has no parent yet.
            If _plotPanel.Parent Is Nothing Then
                _plotPanelRoot.RootPanel = _plotPanel
            End If
        Else
            ' A column can be a pane group or a bare pane; into a bare pane the anchorable itself
            ' is added as a tab instead of the new pane.
            If TypeOf _plotPanel.Children(columnID) Is LayoutAnchorablePaneGroup Then
                CType(_plotPanel.Children(columnID), LayoutAnchorablePaneGroup).Children.Add(p)
            Else
                CType(_plotPanel.Children(columnID), LayoutAnchorablePane).Children.Add(anch)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Returns the column index to add a window to, or -1 to start a new column; w and h give the
    ''' workspace size when the control has not been measured yet.
    ''' </summary>
    Private Function findColumn(Optional w As Integer = -1, Optional h As Integer = -1) As Integer

        Dim maxX As Integer = _plotPanel.ChildrenCount

        ' An empty panel always starts the first column.
        If maxX = 0 Then Return -1

        Dim maxY As Integer = -1
        Dim minY As Integer = -1
        Dim minY_X As Integer
        ' Counts panes per column, treating a bare pane as 1. The first least-filled column
        ' becomes minY_X. Counts [2,2,1] return 2, and [1,2] return 0.
        For i = 0 To maxX - 1
            Dim yy As Integer
            If TypeOf _plotPanel.Children(i) Is LayoutAnchorablePaneGroup Then
                yy = CType(_plotPanel.Children(i), LayoutAnchorablePaneGroup).ChildrenCount()
            Else
                yy = 1
            End If

            If maxY < yy Then
                maxY = yy
            End If
            If minY < 0 OrElse minY > yy Then
                minY = yy
                minY_X = i
            End If
        Next

        ' Columns of unequal height are levelled by filling the shortest one; only when all are
        ' equal does the shape of the workspace decide.
        If minY < maxY Then Return minY_X

        'so A MAXIMUM # OF KOLUMNS ARE REACHED. NOW GO TO HORIZONTAL ORIENTATION
        Dim workspace_width As Double = Me.ActualWidth
        Dim workspace_height As Double = Me.ActualHeight

        ' Before layout the actual size is 0, so the given w and h are used, or else the primary
        ' screen size.
        If workspace_width = 0 Or workspace_height = 0 Then
            'if no width is determined yet, use parameters at construction from _container, or take desktop size
            If w >= 0 And h >= 0 Then
                workspace_width = w
                workspace_height = h
            Else
                workspace_width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
                workspace_height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            End If
        End If
        ' With 2 columns of 2 windows on 1200x800, 1200/3 = 400 beats 800/3 ≈ 267 and a new column
        ' starts; on 800x1200 it returns 0 and column 0 grows.
        If workspace_width / (maxX + 1) > workspace_height / (maxY + 1) Then
            Return -1
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Rebuilds the columns from scratch, placing every plot pane again through findColumn, so the
    ''' final arrangement follows the order panes are found in the layout.
    ''' </summary>
    Public Sub Rearrange(Optional w As Integer = -1, Optional h As Integer = -1)

        'remove panels from _plotPanel
        Dim x As LayoutAnchorablePane
        Dim windows As New List(Of LayoutAnchorablePane)

        For Each x In _plotPanelDM.Layout.Descendents.OfType(Of LayoutAnchorablePane)()

            windows.Add(x)

        Next

        ' Clearing first means every column created below is a pane group, which the cast in the
        ' else branch relies on.
        _plotPanel.Children.Clear()


        'loop across panels and rebuild _plotPanel
        For Each p As LayoutAnchorablePane In windows
            Dim columnID As Integer = findColumn(w, h)
            If columnID < 0 Then
                Dim newpanelGroup As New LayoutAnchorablePaneGroup()
                newpanelGroup.Orientation = System.Windows.Controls.Orientation.Vertical
                newpanelGroup.Children.Add(p)

                _plotPanel.Children.Add(newpanelGroup)
            Else
                CType(_plotPanel.Children(columnID), LayoutAnchorablePaneGroup).Children.Add(p)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Matches by title and closes the first match, so plot titles need to be unique; no match
    ''' throws.
    ''' </summary>
    Private Sub CloseMDIWindow(sender As WorkspaceMDIItem)
        For Each x As LayoutAnchorable In _plotPanelDM.Layout.Descendents.OfType(Of LayoutAnchorable)()
            If sender.Text = x.Title Then
                x.Close()
                Exit Sub
            End If
        Next
        Throw New Exception("Closing window not found")
    End Sub


    ''' <summary>
    ''' Only the reference changes here; the title and ContentId are not refreshed by this method.
    ''' </summary>
    Public Sub ChangeWorkspace(newworkspace As WorkFile)
        _workFile = newworkspace
    End Sub

    ''' <summary>
    ''' Cancels the blink task first, then lets the work file close and drops the reference so later
    ''' calls here find Nothing.
    ''' </summary>
    Private Sub CloseFromGUI(sender As Object, e As CancelEventArgs)
        If _tokenSource IsNot Nothing Then _tokenSource.Cancel()
        If _workFile IsNot Nothing Then
            _workFile.closeFromGUI() ' causes a closeEvent on _layoutdocument which can results in dangling references if left unhandled.
            _workFile = Nothing
        End If

        'note-view		
        'unsubscribe from events 			
        'direct dispose of the control due to a memoryleak in the ctrlNotepad.designer.
        DisposeWinformHost(_diagnosticsHost)
        _diagnosticsHost = Nothing
        _diagnostics = Nothing

        DisposeWinformHost(_notesHost)
        ' The notes control drops its datafile reference before the field is released.
        _notes.ResetDatafileReference()
        _notesHost = Nothing
        _notes = Nothing

        'statistics
        CType(_statsWpf.DataContext, StatisticsViewModel).DataModel.SetDataFileWrapper(Nothing)
        ' The statistics model was given Nothing above, so it no longer holds the work file.
        _statsWpf = Nothing

    End Sub

    ''' <summary>
    ''' Disposes the host's non-public HostContainerInternal through reflection before the host
    ''' itself; if that property is not found, GetValue fails with an exception.
    ''' </summary>
    Private Sub DisposeWinformHost(wfh As WindowsFormsHost)

        CType(GetType(WindowsFormsHost).GetProperty("HostContainerInternal", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.GetProperty).GetValue(wfh, Nothing), IDisposable).Dispose()
        wfh.Dispose()
    End Sub

    ''' <summary>
    ''' Closes the outer tab through AvalonDock.
    ''' </summary>
    Public Sub CloseMe()
        _layoutDocument.Close()
    End Sub

    ''' <summary>
    ''' Brings this file's tab to the front in the main docking manager.
    ''' </summary>
    Public Sub SelectTab()
        _layoutDocument.IsSelected = True
    End Sub


#Region "reconnect object after reimporting layout"
    ''' <summary>
    ''' Subfunction of loadLayout
    ''' The 'loadLayout' method in class DockingManager belongs to a static instance in the avalondock-class library.
    ''' Therefore the object-identity of parent objects, triggers and event listeners is lost after reimporting.
    ''' In this function the parent object is rediscovered in the list of active tabs and reconnected.
    ''' </summary>
    Public Function reconnectAvalonDoc(children As IEnumerable(Of LayoutDocument)) As Boolean


        ' Matches on ContentId "dtab<ID>"; with no match it returns False and the current document
        ' is kept.
        For Each dftab As LayoutDocument In children
            If dftab.ContentId = _layoutDocument.ContentId Then
                _layoutDocument = dftab
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Subfunction of loadLayout
    ''' _plotPanelDM is a static instance in the avalondock-class library. After reimporting layout
    ''' the object identity is changed. This affects the autohidegroup.
    ''' In this function the autohideGoup is re-discovered.
    ''' </summary>
    Public Sub reconnectSideTabs()
        ' Scans the auto-hide sides for the anchorable with the diagnostics panel's ContentId, so
        ' later icon changes reach the instance that is actually shown.
        For Each layElement As ILayoutElement In _plotPanelDM.Layout.Children
            If TypeOf layElement Is LayoutAnchorSide Then
                For Each layGroup As LayoutAnchorGroup In CType(layElement, LayoutAnchorSide).Children
                    If TypeOf layGroup Is LayoutAnchorGroup Then

                        For Each layAnchor As LayoutAnchorable In CType(layGroup, LayoutAnchorGroup).Children
                            If layAnchor.ContentId = diagnosticsPanel.ContentId Then
                                diagnosticsPanel = layAnchor
                            End If
                        Next
                    End If
                Next
            End If
        Next

    End Sub


#End Region

    ''' <summary>
    ''' The ContentId is set from the work file ID before anything else; a missing layout, or one
    ''' whose version needs an upgrade, is ignored and only a layout pass runs.
    ''' </summary>
    Public Sub loadLayout(avalonlayout As WorkFile.LayoutVersioned)

        setAvalonContentID(_workFile.ID)

        If avalonlayout IsNot Nothing AndAlso Not avalonlayout.Version.needsUpgrade(WorkFile.LayoutVersioned.CURRENT_VERSION) Then
            ' The tab's close handler is detached while the layout is replaced and re-attached
            ' after relinking.
            RemoveHandler _layoutDocument.Closing, AddressOf CloseFromGUI

            ' Unlinks the close handlers of the current plot windows, matched by title, before
            ' deserializing replaces those windows.
            For Each dockingChild In _plotPanelDM.Layout.Descendents.OfType(Of LayoutAnchorable)()
                Dim f As WorkspaceMDIItem = Nothing
                For Each m As WorkspaceMDIItem In _workFile.MDIItems
                    If m.Text = dockingChild.Title Then
                        f = m
                        Exit For
                    End If
                Next
                If f IsNot Nothing Then
                    RemoveHandler dockingChild.Closing, AddressOf f.Close
                    RemoveHandler f.CloseMeEvent, AddressOf CloseMDIWindow
                End If
            Next

            ' The stream from saveLayout is left at its end after writing, so it is rewound before
            ' reading.
            avalonlayout.layout.Position = 0
            Dim layoutSerializer As New XmlLayoutSerializer(_plotPanelDM)
            layoutSerializer.Deserialize(avalonlayout.layout)

            'restore references
            _plotPanelRoot = _plotPanelDM.Layout
            ' The first root child is taken as the column panel that addMDIWindow and Rearrange
            ' fill.
            _plotPanel = _plotPanelRoot.Children(0)
            reconnectSideTabs()

            For Each cachedDockable As LayoutAnchorable In _plotPanelDM.Layout.Descendents.OfType(Of LayoutAnchorable)()
                'Link the operational MDIItems PanelDockings
                For Each cachedFileTabItem As WorkspaceMDIItem In _workFile.MDIItems
                    ' Side-view items are skipped, so they stay non-closable and are not linked to
                    ' CloseMDIWindow.
                    If cachedFileTabItem.Text = cachedDockable.Title AndAlso Not TypeOf cachedFileTabItem Is IIFSideViewMDIItem Then
                        cachedDockable.CanClose = True
                        AddHandler cachedDockable.Closing, AddressOf cachedFileTabItem.Close
                        AddHandler cachedFileTabItem.CloseMeEvent, AddressOf CloseMDIWindow
                    End If
                Next
            Next

            AddHandler _layoutDocument.Closing, AddressOf CloseFromGUI
            ' Re-applies content, title and ContentId to the outer document.
            setAvalonSubDocker()

        End If

        _plotPanelDM.UpdateLayout()

    End Sub
    ''' <summary>
    ''' Dispatcher.Invoke runs the serialization on the UI thread and waits, so callers on other
    ''' threads still receive the finished stream.
    ''' </summary>
    Public Function saveLayout() As System.IO.MemoryStream

        Return Me.Dispatcher.Invoke(Function()
                                        Dim layoutSerializer As New XmlLayoutSerializer(_plotPanelDM)
                                        Dim memoryStream As New System.IO.MemoryStream()
                                        layoutSerializer.Serialize(memoryStream)
                                        Return memoryStream
                                    End Function)

    End Function

    ''' <summary>
    ''' Gives the outer document the ContentId "dtab" plus the work file ID, e.g. "dtab7" for ID 7,
    ''' the key reconnectAvalonDoc looks for.
    ''' </summary>
    Public Sub setAvalonContentID()
        setAvalonContentID(_workFile.ID)

    End Sub
    Private Sub setAvalonContentID(ID As Integer)
        _layoutDocument.ContentId = "dtab" & CStr(ID)
    End Sub
    ''' <summary>
    ''' Renumbers windows whose content is of type T: title "Dot 3" with d mapping 3 to 5 becomes
    ''' "Dot 5" with ContentId "plot_Dot 5_id"; for those windows the second space-separated word
    ''' must be an integer, or CInt throws.
    ''' </summary>
    Public Sub setPlotIDs(Of T)(d As Dictionary(Of Integer, Integer))
        For Each x As LayoutAnchorable In _plotPanelDM.Layout.Descendents.OfType(Of LayoutAnchorable)()
            If TypeOf x.Content Is T Then
                Dim i As Integer = CInt(x.Title.Split(" "c)(1))
                If d.ContainsKey(i) Then
                    x.Title = x.Title.Split(" "c)(0) & " " & CStr(d(i))
                    x.ContentId = "plot_" & x.Title & "_id"
                End If
            End If
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Gives keyboard focus to the clicked element unless focus is already inside it; sender is
    ''' late-bound here.
    ''' </summary>
    Private Sub _PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        If Not sender.IsKeyboardFocusWithin Then
            sender.Focus()
        End If
    End Sub

End Class
