Imports System.Collections.ObjectModel
Imports System.Collections.Specialized

''' <summary>
''' The thumbnails of a work file's imaged particles, in file order, each marked whether it is in
''' the selected set.
''' </summary>
Public Class ThumbnailProvider
    Inherits ObservableCollection(Of ThumbnailItem)

    Private _workfile As WorkFile

    Public Sub New(wf As WorkFile)
        _workfile = wf
        For Each p In wf.Datafile.SplittedParticlesWithImages
            Add(New ThumbnailItem(p, wf))
        Next
        updateSet()
    End Sub

    ''' <summary>
    ''' Marks the items whose particle is in the selected set; the reset makes the view filter again.
    ''' </summary>
    Public Sub updateSet()
        Dim inSet As New HashSet(Of Integer)(_workfile.SelectedSet.ParticleIndices)
        For Each thumb In Me
            thumb.InSet = inSet.Contains(thumb.Particle.Index)
        Next
        OnCollectionChanged(New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub

    Public Sub DeInit()
        Clear()
        _workfile = Nothing
    End Sub
End Class
