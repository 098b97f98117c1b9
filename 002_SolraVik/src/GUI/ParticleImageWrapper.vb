Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.Analysis
Imports SolraVik.Data
Namespace GUI
''' <summary>
''' Particle image wrapper class used to maintain various elements of a imaged particle
''' </summary>
''' <remarks></remarks>
Public Class ParticleImageWrapper
    ''' <summary>
    ''' Keeps an imaged particle together with its set, its thumbnail control and a flag for whether
    ''' processing was handled.
    ''' </summary>
    Private _particle As ImagedParticle
    Private _mySet As SolraVik.Data.Analysis.CytoSet
    Private _processingIsHandled As Boolean
    ''' <summary>
    ''' The control that holds the thumbnail of the particle. This control is automatically redrawn on an update.
    ''' </summary>
    ''' <remarks></remarks>
    Private _myThumbnail As ctrlThumbNailPanel

    Public Sub New(ByRef baseParticle As ImagedParticle)
        _particle = baseParticle
        ' This writes to the particle's ImageHandling, so the scale bar is turned off for
        ' everything that uses this particle.
        DrawScalebarInNativeImage = False
    End Sub

    Public Property mySet As SolraVik.Data.Analysis.CytoSet
        Get
            Return _mySet
        End Get
        Set(value As SolraVik.Data.Analysis.CytoSet)
            _mySet = value
        End Set
    End Property

    Public ReadOnly Property IsProcessed As Boolean
        Get
            Return _particle.IsProcessed
        End Get
    End Property

    Public ReadOnly Property CanProcess As Boolean
        Get
            ' Processing needs a background image in the instrument settings.
            Return Not (_particle.CytoSettings.iif.Background Is Nothing)
        End Get
    End Property

    Public Property ProcessingIsHandled As Boolean
        Get
            'if the particle object is nu longer the same as the processing object, return false
            If Not _processingIsHandled = IsProcessed Then
                If _processingIsHandled = True Then
                    _processingIsHandled = False
                End If
            End If
            Return _processingIsHandled
        End Get
        Set(value As Boolean)
            _processingIsHandled = value
        End Set
    End Property

    Public ReadOnly Property FLRtotal As Single
        Get
            Return Particle.getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.FLRed)(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Total)
        End Get
    End Property

    Public ReadOnly Property SWSlength As Single
        Get
            Return Particle.getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.SWS)(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Length)
        End Get
    End Property

    ''' <summary>
    ''' Ratio of the left to the right forward scatter peak, e.g. 200 and 50 give 4.0. It is
    ''' Double.MaxValue when the low peak is not positive.
    ''' </summary>
    Public ReadOnly Property FwsRatio As Double
        Get
            If _particle.CytoSettings.hasFJDataElectronics Then
                'for fj we can use the FWS Peak
                Dim highpeak As Double = _particle.getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.FWSL)(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Maximum)
                Dim lowPeak As Double = _particle.getChannelByType(SolraVik.CytoSettings.ChannelTypesEnum.FWSR)(SolraVik.Data.ParticleHandling.Channel.ChannelData.ParameterSelector.Maximum)
                Dim ratioValue As Double = Double.MaxValue
                If lowPeak > 0 Then
                    ratioValue = (highpeak / lowPeak)

                End If
                Return ratioValue

            Else
                Dim highdata() As Byte = _particle.ChannelData_Hardware.Item(0).Data_Raw
                Dim lowdata() As Byte = _particle.ChannelData_Hardware.Item(1).Data_Raw
                Dim highpeak As Byte = 0
                Dim lowPeak As Byte = 0
                ' The first and last samples are skipped. Arrays shorter than three samples leave
                ' both peaks at 0, so the ratio is Double.MaxValue. lowdata must be at least as
                ' long as highdata.
                For i As Integer = 1 To highdata.Length - 2
                    If highdata(i) > highpeak Then
                        highpeak = highdata(i)
                    End If
                    If lowdata(i) > lowPeak Then
                        lowPeak = lowdata(i)
                    End If
                Next
                Dim ratioValue As Double = Double.MaxValue
                If lowPeak > 0 Then
                    ' In VB "/" on two Bytes gives a Double, so 3 and 2 give 1.5, not 1.
                    ratioValue = (highpeak / lowPeak)
                End If
                Return ratioValue
            End If
        End Get
    End Property

    Public ReadOnly Property Particle As ImagedParticle
        Get
            Return _particle
        End Get
    End Property
    ''' <summary>
    ''' Retrieve either the processed or the original image
    ''' </summary>
    ''' <param name="showOriginal">A boolean: if True the original image is returned, false the processed</param>
    ''' <returns>A Image</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Image(ByVal showOriginal As Boolean) As Image
        Get
            If showOriginal Then
                If DrawScalebarInNativeImage Then
                    Return _particle.ImageHandling.FullImageWithScalebar
                Else
                    Return _particle.Image
                End If
            Else
                Return _particle.ProcessedImage
            End If
        End Get
    End Property
    ''' <summary>
    ''' Update the thumbmail based on the boolean value
    ''' </summary>
    ''' <param name="showProcessed">Boolean passed on to Image: if True the original image is shown, false the processed</param>
    ''' <remarks></remarks>
    Public Sub updateThumbnailImage(ByVal showProcessed As Boolean)
        ' The Thumbnail must be set before this is called. True here selects the original image.
        Me.Thumbnail.Image = Me.Image(showProcessed)
    End Sub

    ''' <summary>
    ''' Has no field of its own; it reads and writes the particle's ImageHandling.Scalebar.
    ''' </summary>
    Public Property DrawScalebarInNativeImage As Boolean
        Get

            Return Particle.ImageHandling.Scalebar
        End Get
        Set(value As Boolean)
            Particle.ImageHandling.Scalebar = value
        End Set
    End Property

    ''' <summary>
    ''' The control that holds the thumbnail of the particle. This control is automatically redrawn on an update.
    ''' </summary>
    ''' <value>The panel</value>
    ''' <returns>The panel</returns>
    ''' <remarks></remarks>
    Public Property Thumbnail As ctrlThumbNailPanel
        Get
            Return _myThumbnail
        End Get
        Set(value As ctrlThumbNailPanel)
            _myThumbnail = value
        End Set
    End Property
End Class
End Namespace
