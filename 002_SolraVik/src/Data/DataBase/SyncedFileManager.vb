' Builds a merged list of files known locally and on the remote source. load refreshes the local
' FileManager and queues a remote ls task. When the client raises ls, client_ls stores the remote
' list, drops the cached merge and raises this class's ls event. Files then rebuilds the merge on
' its next read by pairing entries with equal FilePath. Files must not be read before the first ls
' reply, since _remote is only set there.
Imports SolraVik.Remote
Imports System.Collections.Generic



Namespace Data.DataBase
<Serializable()> _
Public Class SyncedFileManager

    Private _remote As FileManager
    Private _local As FileManager
    Public Event ls()
    Private WithEvents _client As SolraVik.Remote.FileClient
    Private _cytosettings As SolraVik.CytoSettings.SolraVikSetting

    Public Sub New(client As SolraVik.Remote.FileClient, local As FileManager, cytosettings As SolraVik.CytoSettings.SolraVikSetting)
        _local = local
        _client = client
        _cytosettings = cytosettings
    End Sub

    Private Sub client_ls(f As SolraVik.Remote.RFile.FileList) Handles _client.ls
        _remote = f.FileManager
        ' Clearing the cache makes Files recompute from the new remote list.
        _files = Nothing
        RaiseEvent ls()
    End Sub

    ''' <summary>
    ''' Perform an ls on remote source
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub load()
        ' ls local
        _local.load()
        
        ' ls remote
        Dim settings = New RemoteSettings(Mode.SendToDalreNia)
        ' Asynchronous: the result comes back through client_ls.
        _client.addtask(New ClientTask_ls(settings, "cyz"))
    End Sub

    ''' <summary>
    ''' Cached merge; Nothing means it must be rebuilt.
    ''' </summary>
    Dim _files As List(Of SyncedCYZFile)
    Public ReadOnly Property Files As List(Of SyncedCYZFile)
        Get
            If Object.Equals(Nothing, _files) Then
                Dim l as List(Of SyncedCYZFile) = New List(Of SyncedCYZFile)
                
                ' Copies are made so that matched remote entries can be removed without changing
                ' either manager's lists.
                Dim r_l As List(Of CYZFile) = New List(Of cyzFile)
                For i = 0 To _local.Files.Count - 1
                    r_l.Add( _local.Files(i))
                Next
                
                Dim o_l As List(Of CYZFile) = New List(Of cyzFile)
                For i = 0 To _remote.Files.Count - 1
                    o_l.Add( _remote.Files(i))
                Next
                
                'Find local files on remote
                For i = 0 To r_l.Count - 1
                    Dim r_l_isOnRemote = false
                    
                    For j = 0 To o_l.Count - 1
                        ' Each matched remote entry is removed, so it pairs with at most one local
                        ' file; a second local file with the same path is listed as local only.
                        ' For example, local {a, b} and remote {b, c} give a (True, False), b
                        ' (True, True) and c (False, True).
                        If r_l(i).FilePath = o_l(j).FilePath Then
                            l.Add(New SyncedCYZFile(r_l(i), True, True))
                            o_l.removeAt(j)
                            r_l_isOnRemote = True
                            Exit For
                        End If
                    Next
                    
                    If Not r_l_isOnRemote Then
                        l.Add(New SyncedCYZFile(r_l(i), True, False))
                    End If
                Next
                
                'Add remaining files on remote
                For j = 0 To o_l.Count - 1
                    l.Add(New SyncedCYZFile(o_l(j), False, True))
                Next
                
                _files = l
            End If
            
            Return _files
        End Get
    End Property
End Class
End Namespace
