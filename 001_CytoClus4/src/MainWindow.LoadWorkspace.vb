Imports Xceed.Wpf.AvalonDock.Layout

Partial Public Class MainWindow

    ''' <summary>
    ''' Makes w the workspace of this window: its dock layout, then its files (if wanted) each in
    ''' a tab again, then the sets pane and the status bar.
    ''' </summary>
    Private Async Function loadWorkspaceAsync(w As WorkspaceController) As Task
        connectWorkspace(w)
        w.loadLayout(_dockingManager)
        ' A loaded layout replaces the pane objects, so the files' pane is looked up again.
        _tabLayoutDocumentPane = _dockingManager.Layout.Descendents.OfType(Of LayoutDocumentPane)().First()
        Await w.reloadFilesAsync(_tabLayoutDocumentPane)
        reInstantiateGUI()
        initStatusBar()
        GUIFileOpen()
    End Function
End Class
