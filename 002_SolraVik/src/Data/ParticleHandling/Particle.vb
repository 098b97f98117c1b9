Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.Data.SegmentedData
Imports SolraVik.MeasurementSettings

Namespace Data.ParticleHandling

    ''' <summary>
    ''' One measured particle: the raw pulse of every hardware channel and, per entry of the
    ''' settings' ChannelList, the channel data (hardware or virtual) the analysis works on.
    ''' </summary>
    <Serializable()>
    Public Class Particle
        Public Enum VectorMode
            Channel
            fft
        End Enum

        Public Enum NormalizeMode
            maximize_between_zero_to_one
        End Enum

        Private ReadOnly _id As Integer
        Private _index As Integer
        Private ReadOnly _hardware As List(Of ChannelData_Hardware)
        Private ReadOnly _channels As ChannelData()
        Private ReadOnly _cytoSettings As SolraVikSetting

        Public Sub New(channels As ChannelData_Hardware(), id As Integer, cytoSettings As SolraVikSetting, measurement As Measurement)
            _id = id
            _cytoSettings = cytoSettings
            _hardware = New List(Of ChannelData_Hardware)(channels)
            _channels = BuildChannelList(measurement)
        End Sub

        ''' <summary>Rebuilds a particle saved as RawParticle in a segmented file.</summary>
        Public Sub New(rp As RawParticle, cytoSettings As SolraVikSetting, measurement As Measurement, measurementStart As DateTime)
            Me.New(Demultiplex(rp.getMultiplexedBytes(), CSng((rp.TimeOfArrival - measurementStart).TotalSeconds), cytoSettings, measurement), rp.ID, cytoSettings, measurement)
        End Sub

        ''' <summary>Splits sample-multiplexed bytes into one hardware channel per settings channel.</summary>
        Friend Shared Function Demultiplex(bytes As Byte(), timeOfArrival As Single, cs As SolraVikSetting, m As Measurement) As ChannelData_Hardware()
            Dim nCh = cs.channels.Length
            Dim nSamples = bytes.Length \ nCh
            Dim res(nCh - 1) As ChannelData_Hardware
            For c = 0 To nCh - 1
                Dim d(nSamples - 1) As Byte
                For i = 0 To nSamples - 1
                    d(i) = bytes(i * nCh + c)
                Next
                res(c) = New ChannelData_Hardware(m.ChannelDataConversion(c), d, cs.channels(c), cs, timeOfArrival)
            Next
            Return res
        End Function

        Private Function BuildChannelList(m As Measurement) As ChannelData()
            Dim conv = If(m IsNot Nothing AndAlso m.ChannelDataConversion IsNot Nothing AndAlso m.ChannelDataConversion.Length > 0, m.ChannelDataConversion(0), LogConversion.OriginalLog)
            Dim list = _cytoSettings.ChannelList
            Dim res(list.Count - 1) As ChannelData
            Dim curvature As ChannelData_FWSCurvature = Nothing
            For i = 0 To list.Count - 1
                Dim w = list(i)
                If w.IsHWChannel Then
                    res(i) = _hardware(w.HW_channel_id)
                    Continue For
                End If
                Dim info = w.ChannelInfo
                Select Case w.VirtualChannelType
                    Case VirtualChannelInfo.VirtualChannelType.FWS_L_plus_R, VirtualChannelInfo.VirtualChannelType.Curvature_L_div_R
                        If curvature Is Nothing Then
                            Dim lr As Object = info ' VirtualFWSCurvatureChannelInfo or VirtualCurvatureChannelInfo
                            curvature = New ChannelData_FWSCurvature(conv, _hardware(lr.FWSL), _hardware(lr.FWSR), _cytoSettings)
                        End If
                        If w.VirtualChannelType = VirtualChannelInfo.VirtualChannelType.FWS_L_plus_R Then
                            res(i) = curvature
                        Else
                            res(i) = New ChannelData_Curvature(_cytoSettings, curvature, info, curvature.TimeOfArrival)
                        End If
                    Case VirtualChannelInfo.VirtualChannelType.DualFocusLeft, VirtualChannelInfo.VirtualChannelType.DualFocusRight
                        Dim df = New ChannelData_DualFocus(_cytoSettings, _hardware(CType(info, VirtualDualFocusChannelInfo).HWChannelIndex))
                        Dim half = If(w.VirtualChannelType = VirtualChannelInfo.VirtualChannelType.DualFocusLeft, ChannelData_DualFocus.LeftOrRightHalf.LeftHalf, ChannelData_DualFocus.LeftOrRightHalf.RightHalf)
                        res(i) = New ChannelData_DualFocusHalf(_cytoSettings, df, info, half)
                    Case VirtualChannelInfo.VirtualChannelType.HF_plus_LF_Summed
                        res(i) = New ChannelData_HFSubtractChannel(_cytoSettings, _hardware(info.HF_HardwareChannelIndex), _hardware(info.LF_HardwareChannelIndex), info)
                    Case VirtualChannelInfo.VirtualChannelType.LF_Filtered
                        res(i) = New ChannelData_LFFilteredChannel(_cytoSettings, _hardware(info.LF_HardwareChannelIndex), _hardware(info.HF_HardwareChannelIndex), info)
                End Select
            Next
            Dim sws = res.FirstOrDefault(Function(c) c IsNot Nothing AndAlso c.Information IsNot Nothing AndAlso c.Information.Channel_Type = ChannelTypesEnum.SWS)
            For Each c In res
                If c IsNot Nothing Then c.SwsChannel = sws
            Next
            Return res
        End Function

        Public ReadOnly Property ID As Integer
            Get
                Return _id
            End Get
        End Property

        ''' <summary>Position in the particle list of the data file wrapper.</summary>
        Public Property Index As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                _index = value
            End Set
        End Property

        ''' <summary>Channel data per entry of CytoSettings.ChannelList.</summary>
        Public ReadOnly Property ChannelData As ChannelData()
            Get
                Return _channels
            End Get
        End Property

        ''' <summary>Channel data per hardware channel (CytoSettings.channels).</summary>
        Public ReadOnly Property ChannelData_Hardware As List(Of ChannelData_Hardware)
            Get
                Return _hardware
            End Get
        End Property

        Public ReadOnly Property CytoSettings As SolraVikSetting
            Get
                Return _cytoSettings
            End Get
        End Property

        Public Overridable ReadOnly Property hasImage As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Number of samples of the pulse.</summary>
        Public ReadOnly Property Length As Integer
            Get
                Return _hardware(0).Data_Raw.Length
            End Get
        End Property

        ''' <summary>Time of flight through the laser beam, in samples.</summary>
        Public ReadOnly Property TOF As Single
            Get
                Return Length
            End Get
        End Property

        ''' <summary>Seconds from the start of acquisition to the arrival of the particle.</summary>
        Public ReadOnly Property TimeOfArrivalRelative As Single
            Get
                Return _hardware(0).TimeOfArrival
            End Get
        End Property

        ''' <summary>Arrival time of the particle for an acquisition started at startAcquire.</summary>
        Default Public ReadOnly Property Item(startAcquire As DateTime) As DateTime
            Get
                Return startAcquire.AddSeconds(TimeOfArrivalRelative)
            End Get
        End Property

        Public ReadOnly Property numberOfVisibleChannels As Integer
            Get
                Return _channels.Count(Function(c) c.Information IsNot Nothing AndAlso c.Information.visible)
            End Get
        End Property

        ''' <summary>The value of this particle on a plot axis.</summary>
        Public Function getDataForAxis(axis As Analysis.Axis) As Single
            Return axis.GetValue(Me)
        End Function

        ''' <summary>The channel data of the settings' channel of the given type (SolraVikSetting.getChannellistItemByType).</summary>
        Public Function getChannelByType(t As ChannelTypesEnum) As ChannelData
            Dim w = _cytoSettings.getChannellistItemByType(t)
            If w Is Nothing Then Throw New SolraVikDoesNotHaveThisChannelException(t.ToString())
            Return If(w.IsHWChannel, _hardware(w.HW_channel_id), _channels(w.ID))
        End Function

        ''' <summary>The raw bytes multiplexed sample by sample over the hardware channels.</summary>
        Public Function getMultiPlexedByteData() As Byte()
            Dim nCh = _hardware.Count
            Dim n = Length
            Dim res(n * nCh - 1) As Byte
            For c = 0 To nCh - 1
                Dim d = _hardware(c).Data_Raw
                For i = 0 To n - 1
                    res(i * nCh + c) = d(i)
                Next
            Next
            Return res
        End Function

        ''' <summary>
        ''' The pulses of the visible channels one after another, each resampled to len values
        ''' (VectorMode.Channel) or given as the magnitudes of its first len Fourier components
        ''' (VectorMode.fft), scaled so the largest value of each channel is 1.
        ''' </summary>
        Public Function ParticleVector(len As Integer, mode As VectorMode, normalize As NormalizeMode) As Double()
            Dim res As New List(Of Double)
            For Each c In _channels.Where(Function(ch) ch.Information IsNot Nothing AndAlso ch.Information.visible)
                Dim d = c.Data.Select(Function(v) CDbl(v)).ToArray()
                Dim part(len - 1) As Double
                If mode = VectorMode.Channel Then
                    For i = 0 To len - 1
                        part(i) = If(d.Length = 0, 0, d(CInt(Math.Floor(i * d.Length / len))))
                    Next
                Else
                    Dim cplx = d.Select(Function(v) New Numerics.Complex(v, 0)).ToArray()
                    If cplx.Length > 0 Then MathNet.Numerics.IntegralTransforms.Fourier.Forward(cplx)
                    For i = 0 To Math.Min(len, cplx.Length) - 1
                        part(i) = cplx(i).Magnitude
                    Next
                End If
                Dim max = If(part.Length > 0, part.Max(), 0)
                If max > 0 Then
                    For i = 0 To part.Length - 1
                        part(i) /= max
                    Next
                End If
                res.AddRange(part)
            Next
            Return res.ToArray()
        End Function
    End Class

    ''' <summary>A particle with an image taken by the imaging camera.</summary>
    <Serializable()>
    Public Class ImagedParticle
        Inherits Particle

        Private ReadOnly _image As CytoImage

        Public Sub New(channels As ChannelData_Hardware(), id As Integer, cytoSettings As SolraVikSetting, measurement As Measurement, imageStream As IO.MemoryStream)
            MyBase.New(channels, id, cytoSettings, measurement)
            _image = New CytoImage(imageStream, cytoSettings)
        End Sub

        Public Sub New(rp As RawParticle, cytoSettings As SolraVikSetting, measurement As Measurement, measurementStart As DateTime, imageStream As IO.MemoryStream)
            MyBase.New(rp, cytoSettings, measurement, measurementStart)
            _image = New CytoImage(imageStream, cytoSettings)
        End Sub

        Public Overrides ReadOnly Property hasImage As Boolean
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property ImageHandling As CytoImage
            Get
                Return _image
            End Get
        End Property

        Public ReadOnly Property Image As Image
            Get
                Return _image.Image
            End Get
        End Property

        Public ReadOnly Property ProcessedImage As Image
            Get
                Return _image.ProcessedImage
            End Get
        End Property

        Public ReadOnly Property ProcessedImageWpf As System.Windows.Media.Imaging.BitmapSource
            Get
                Dim ms As New IO.MemoryStream()
                _image.ProcessedImage.Save(ms, Imaging.ImageFormat.Png)
                ms.Position = 0
                Dim bmp As New System.Windows.Media.Imaging.BitmapImage()
                bmp.BeginInit()
                bmp.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
                bmp.StreamSource = ms
                bmp.EndInit()
                bmp.Freeze()
                Return bmp
            End Get
        End Property

        Public ReadOnly Property IsProcessed As Boolean
            Get
                Return _image.IsProcessed
            End Get
        End Property

        Public ReadOnly Property CroppedResult As CytoImage.CropResultEnum
            Get
                Return _image.CropResult
            End Get
        End Property
    End Class

    ''' <summary>A group of particles (by index) saved with a data file, e.g. by clustering in MATLAB.</summary>
    <Serializable()>
    Public Class Cluster
        Public ReadOnly ID As Integer
        Public ReadOnly ParticleIndices As Integer()
        Public ReadOnly Level As Integer

        Public Sub New(id As Integer, particleIndices As Integer(), level As Integer)
            Me.ID = id
            Me.ParticleIndices = particleIndices
            Me.Level = level
        End Sub
    End Class
End Namespace
