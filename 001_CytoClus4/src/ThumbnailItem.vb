Imports System.ComponentModel
Imports System.Windows.Media
Imports SolraVik.Data.ParticleHandling

''' <summary>
''' One imaged particle in the images side view. The thumbnail (the processed image) is made on
''' first use and dropped by InvalidateImage.
''' </summary>
Public Class ThumbnailItem
    Implements INotifyPropertyChanged

    Private ReadOnly _particle As ImagedParticle
    Private ReadOnly _workFile As WorkFile
    Private _image As ImageSource

    Public Sub New(particle As ImagedParticle, wf As WorkFile)
        _particle = particle
        _workFile = wf
    End Sub

    Public ReadOnly Property Particle As ImagedParticle
        Get
            Return _particle
        End Get
    End Property

    Public ReadOnly Property WorkFile As WorkFile
        Get
            Return _workFile
        End Get
    End Property

    ''' <summary>
    ''' Whether the particle is in the work file's selected set (set by ThumbnailProvider.updateSet).
    ''' </summary>
    Public Property InSet As Boolean

    ''' <summary>
    ''' False once processing found no particle in the image (cropping against the background failed).
    ''' </summary>
    Public ReadOnly Property Visible As Boolean
        Get
            Return _particle.CroppedResult <> CytoImage.CropResultEnum.Failed
        End Get
    End Property

    Public ReadOnly Property IsLoaded As Boolean
        Get
            Return _image IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The thumbnail shown in the list; made when first asked for.
    ''' </summary>
    Public ReadOnly Property Image As ImageSource
        Get
            If Not IsLoaded Then load()
            Return _image
        End Get
    End Property

    Public Sub load()
        _image = _particle.ProcessedImageWpf
    End Sub

    ''' <summary>
    ''' Drops the processed image, so it is made again (e.g. after the crop settings changed).
    ''' </summary>
    Public Sub InvalidateImage()
        _particle.ImageHandling.ClearProcessedImage()
        _image = Nothing
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Image"))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
