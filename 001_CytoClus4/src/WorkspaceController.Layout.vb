Imports Xceed.Wpf.AvalonDock
Imports Xceed.Wpf.AvalonDock.Layout
Imports Xceed.Wpf.AvalonDock.Layout.Serialization

Partial Public Class WorkspaceController

    ''' <summary>
    ''' Puts back the main window's dock layout that saveLayout (or a layout reset) stored; a
    ''' layout of an older version is left out. The reset is then done, so later saves keep the
    ''' files' layouts again.
    ''' </summary>
    Public Sub loadLayout(dockingManager As DockingManager)
        If _avalonLayoutVersioned IsNot Nothing AndAlso Not _avalonLayoutVersioned.Version.needsUpgrade(LayoutVersioned.CURRENT_VERSION) Then
            _avalonLayoutVersioned.layout.Position = 0
            Dim serializer As New XmlLayoutSerializer(dockingManager)
            serializer.Deserialize(_avalonLayoutVersioned.layout)
        End If
        _ClearLayout = False
    End Sub

    ''' <summary>
    ''' Reopens a tab for each file this workspace held and reloads the files, when the user (or
    ''' the FileBehaviorOnStartup setting) wants them back; otherwise the workspace keeps no files.
    ''' </summary>
    Public Async Function reloadFilesAsync(tabLayoutDocumentPane As LayoutDocumentPane) As Task
        If _workfiles.Count = 0 Then Return
        If Not CheckLoadPreviousDataFiles() Then
            _workfiles.Clear()
            Return
        End If
        Dim loads As New List(Of Task)
        For Each wf As WorkFile In New List(Of WorkFile)(_workfiles)
            reopenGUITab(wf, tabLayoutDocumentPane)
            loads.Add(reloadFileAsync(wf))
        Next
        Await Task.WhenAll(loads)
        setWorkfileTitleIDs()
        updateAfterWorkfilesLoaded()
    End Function

End Class
