' Converts the 8-bit pulse-shape samples of hardware channels into millivolt arrays and builds
' derived channels on top of them. ChannelData_Hardware maps each raw byte through a lookup table
' from the settings and repairs sync-pulse edges and isolated zero samples. It then smooths the
' result and caches it in _data unless DO_NOT_CACHE_PULSE_SHAPES is set. The combined FWS channel
' sums a left and a right hardware channel and derives a mean-corrected curvature, which the
' curvature channel exposes. The ratio, dual-focus, HF-subtract and LF-filtered channels forward
' to or combine other channels' Data and Data_mV_unsmoothed. ForceAlterelSpikeFilter must run
' before the first caching read of Data, because it throws once _data is set.
Imports System.Drawing
Imports SolraVik.CytoSettings


Namespace Data.ParticleHandling.Channel

 
    ''' <summary>
    ''' Hardware channel backed either by raw bytes, which are converted lazily on the first Data
    ''' read, or by an already converted Single array.
    ''' </summary>
    <Serializable()>
Public Class ChannelData_Hardware
        Inherits ChannelData

#Region "Constructors"
        ''' <summary>
        ''' Raw byte samples, one per time step, read by Data, Data_mV_unsmoothed and the spike
        ''' filter. The Single() constructor leaves this Nothing.
        ''' </summary>
        Protected Friend _data_raw As Byte()
        ''' <summary>
        ''' Cached smoothed samples. Nothing means not yet computed, and ForceAlterelSpikeFilter
        ''' checks this to decide whether it may still run.
        ''' </summary>
        Protected Friend _data() As Single


        ''' <summary>
        ''' Selects which table mV_lookupNew returns. The constructor that takes only raw bytes
        ''' leaves it at its default value.
        ''' </summary>
        Protected Friend ReadOnly _channelDataConversion As MeasurementSettings.LogConversion
        ''' <summary>
        ''' Used to create an 'empty' channel when the channel is digitially disabled. So it has no 
        ''' data.
        ''' </summary>
        ''' <param name="dataConversion"></param>
        ''' <param name="cytoSettings"></param>
        ''' <remarks></remarks>
        Protected Friend Sub New(ByVal dataConversion As MeasurementSettings.LogConversion, ByVal cytoSettings As CytoSettings.SolraVikSetting, ByVal timeofarrival As Single)
            ' No samples or channel information are stored. Derived classes such as the combined
            ' FWS channel use this constructor and supply their own Data.
            MyBase.New(cytoSettings, timeofarrival)
            _channelDataConversion = dataConversion
        End Sub

        Public Sub New(ByVal dataConversion As MeasurementSettings.LogConversion, ByVal data As Byte(), ByVal info As CytoSettings.Channel, ByVal cytoSettings As CytoSettings.SolraVikSetting, ByVal timeofarrival As Single)
            MyBase.New(cytoSettings, timeofarrival)
            _channelDataConversion = dataConversion
            _channelInformation = info
            _data_raw = data
        End Sub
        ''' <summary>
        ''' The array is taken as finished data, so Data returns it directly without lookup or
        ''' smoothing. Members that read raw bytes rely on _data_raw, which stays Nothing here.
        ''' </summary>
        Public Sub New(ByVal dataConversion As MeasurementSettings.LogConversion, ByVal data As Single(), ByVal info As CytoSettings.Channel, ByVal cytoSettings As CytoSettings.SolraVikSetting, ByVal timeofarrival As Single)
            MyBase.New(cytoSettings, timeofarrival)
            _channelDataConversion = dataConversion
            _channelInformation = info
            _data = data
        End Sub
        Public Sub New(ByVal dataRaw As Byte(), ByVal info As CytoSettings.channel, ByVal cytoSettings As CytoSettings.SolraVikSetting, ByVal timeofarrival As Single)
            MyBase.New(cytoSettings, timeofarrival)
            _channelInformation = info
            _data_raw = dataRaw
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property Data_Raw As Byte()
            Get
                Return _data_raw
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Runs the same conversion as Data but removes periodic spikes before smoothing. The
        ''' result is always stored in _data, whatever DO_NOT_CACHE_PULSE_SHAPES says. A caching
        ''' Data read before this call makes it throw. With caching off, Data never sets _data, so
        ''' the check still passes.
        ''' </summary>
        Public Sub ForceAlterelSpikeFilter(spikeStart As Integer)
            If Not (_data Is Nothing) Then Throw New Exception("Internal Error: Alterel SPike filtering should be called before the first data is loaded!")
            Dim castArr(0 To _data_raw.Length - 1) As Single
            ConvertByteValuesAndFilterSync(castArr, _data_raw, _channelInformation.SyncPulseValue, _channelDataConversion)
            AlterelInplaceSpikeFilter(castArr, spikeStart)
            If LegacySmooth Then
                _data = LegacySmoothData(castArr)
            Else
                _data = SmoothData(castArr)
            End If
        End Sub

        ''' <summary>
        ''' Filters every index congruent to startIdx modulo 31 inside the array, first upward and
        ''' then downward. For example, startIdx 130 with 100 samples skips the upward pass and
        ''' filters 99, 68, 37 and 6. startIdx -5 filters 26, 57 and 88.
        ''' </summary>
        Protected Sub AlterelInplaceSpikeFilter(chanData As Single(), startIdx As Integer)
            Dim i As Integer = startIdx
            While i < chanData.Length
                If i >= 0 Then AlterelFilterSingleSpikeInPlace(chanData, i)
                i += 31
            End While
            ' Starts one step below startIdx so the start position is not filtered twice.
            i = startIdx - 31
            While i >= 0
                If i < chanData.Length Then AlterelFilterSingleSpikeInPlace(chanData, i)
                i -= 31
            End While
        End Sub

        ''' <summary>
        ''' Replaces one sample with the mean of its neighbours, e.g. 10, 50, 20 becomes 10, 15, 20.
        ''' At the ends it copies the single neighbour. Spikes are 31 apart, so the neighbours read
        ''' here are never values this filter has already changed.
        ''' </summary>
        Protected Sub AlterelFilterSingleSpikeInPlace(chanData As Single(), spikeIdx As Integer)
            'case begin of array
            If spikeIdx = 0 Then
                chanData(0) = chanData(1)
                Exit Sub
            End If
            'case end of array
            If spikeIdx = chanData.Length - 1 Then
                chanData(spikeIdx) = chanData(spikeIdx - 1)
                Exit Sub
            End If
            'case middle of array
            chanData(spikeIdx) = CType(chanData(spikeIdx - 1) + chanData(spikeIdx + 1), Single) / 2
        End Sub


        ''' <summary>
        ''' dest must hold at least src.Length elements. Each byte indexes the lookup table
        ''' directly. A sync-pulse value is replaced only in the first and last positions. Inside
        ''' the array, only a zero lying between two non-zero bytes is replaced, by the lookup of
        ''' their averaged byte value. With a single sample the edge block and the loop are both
        ''' skipped, so dest(0) stays zero.
        ''' </summary>
        Protected Sub ConvertByteValuesAndFilterSync(ByVal dest As Single(), ByVal src As Byte(), ByVal syncPulseValue As Short, ByVal _dataConv As MeasurementSettings.LogConversion)
            Dim ADCtoSingle As Single() = _cytosettings.mV_lookupNew(_dataConv)
            Dim dataValLen As Integer = CInt(src.Length)
            If dataValLen > 1 Then
                'can not interpolate edges of array
                If (src(0) = syncPulseValue) Then
                    ' The first sample cannot be averaged, so the converted value of its right
                    ' neighbour is used instead.
                    dest(0) = ADCtoSingle(src(1))
                Else
                    dest(0) = ADCtoSingle(src(0))
                End If
                If src(dataValLen - 1) = syncPulseValue Then
                    ' Likewise the last sample takes its left neighbour's converted value.
                    dest(dataValLen - 1) = ADCtoSingle(src(dataValLen - 2))
                Else
                    dest(dataValLen - 1) = ADCtoSingle(src(dataValLen - 1))
                End If
            End If

            'interpolate spike values
            For i As Integer = 1 To dataValLen - 2
                If src(i) = 0 AndAlso i > 0 And i < dataValLen - 1 AndAlso src(i - 1) > 0 AndAlso src(i + 1) > 0 Then
                    ' Worked example: neighbours 41 and 60 give 101 / 2 = 50.5. CInt rounds half
                    ' to even, so table entry 50 is used.
                    dest(i) = ADCtoSingle(CInt(CInt(CSng(src(i - 1)) + CSng(src(i + 1))) / 2))
                Else
                    dest(i) = ADCtoSingle(src(i))
                End If
            Next
        End Sub


        ''' <summary>
        ''' Lazily converts, then smooths with either the legacy or the current routine depending on
        ''' the shared LegacySmooth flag. When caching is on, callers receive the cached array
        ''' itself, so writing into it changes the channel's data for every later reader.
        ''' </summary>
        Public Overrides ReadOnly Property Data As Single()
            Get
                If _data Is Nothing Then
                    'The data obtained from the SolraVik is 8 bit and
                    Dim castArr(0 To _data_raw.Length - 1) As Single
                    ConvertByteValuesAndFilterSync(castArr, _data_raw, _channelInformation.SyncPulseValue, _channelDataConversion)
                    Dim tmp As Single()
                    If ChannelData.LegacySmooth Then
                        tmp = LegacySmoothData(castArr)
                    Else
                        tmp = SmoothData(castArr)
                    End If
                    ' With caching disabled, every read reconverts the whole pulse and returns a
                    ' new array.
                    If DO_NOT_CACHE_PULSE_SHAPES Then
                        Return tmp
                    Else
                        _data = tmp
                    End If
                End If
                Return _data
            End Get

        End Property

        ''' <summary>
        ''' Plain per-byte table lookup with no sync or zero repair and no smoothing, rebuilt on
        ''' every read.
        ''' </summary>
        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get

                Dim res(0 To Data_Raw.Length - 1) As Single
                For i As Integer = 0 To Data_Raw.Length - 1
                    res(i) = _cytosettings.mV_lookupNew(_channelDataConversion)(Data_Raw(i))
                Next
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Scales the caller's array in place by amplitudeFactor, then resamples it to lengthFactor
        ''' times its length. For example, 100 samples with lengthFactor 1.5 become 150. The new
        ''' length passes through CShort.
        ''' </summary>
        Private Function Calibrate(ByVal d As Double()) As Double()
            For i As Integer = 0 To d.Length - 1
                d(i) *= _channelInformation.Calibration.amplitudeFactor
            Next
            d = Interpolate(d, CShort(_channelInformation.Calibration.lengthFactor * d.Length))
            Return d
        End Function
        ''' <summary>
        ''' Builds a linear spline over x = 0 … n-1 and samples it at i·n/length. For n = 100 and
        ''' length 150, output 3 reads x = 2. Inputs shorter than four samples give an all-zero
        ''' array of the requested length.
        ''' </summary>
        Private Function Interpolate(ByVal ChData As Double(), ByVal length As Short) As Double()

            If (ChData.Length < 4) Then
                Return New Double(length - 1) {}
            End If
            Dim channelX As Double() = createTArray(ChData.Length)
            Dim chanNewLen = New Double(length - 1) {}
            Dim spline As MathNet.Numerics.Interpolation.LinearSpline = MathNet.Numerics.Interpolation.LinearSpline.Interpolate(channelX, ChData)
            For i As Integer = 0 To length - 1
                chanNewLen(i) = spline.Interpolate(i / (length / ChData.Length))
            Next
            Return chanNewLen
        End Function

        ''' <summary>
        ''' Returns 0, 1, …, length-1 as the x positions for the spline.
        ''' </summary>
        Private Function createTArray(length As Integer) As Double()
            Dim result As Double() = New Double(length - 1) {}
            For i As Integer = 0 To result.Length - 1
                result(i) = i
            Next
            Return result
        End Function

    End Class

    ''' <summary>
    ''' Combines a left and a right forward-scatter channel. Data is the smoothed per-sample sum,
    ''' and Curvature is the normalised right-minus-left difference with its mean removed. The
    ''' instance holds no raw bytes of its own and takes its time of arrival from the left channel.
    ''' </summary>
    <Serializable()>
    Public Class ChannelData_FWSCurvature
        Inherits ChannelData_Hardware

        ''' <summary>
        ''' Curvature cache, filled together with _data so both always come from the same
        ''' computation.
        ''' </summary>
        Dim _curvData As Single()
        Dim _fwsl As ChannelData_Hardware
        Dim _FWSR As ChannelData_Hardware

        ''' <summary>
        ''' Shared definition returned by Information for every instance.
        ''' </summary>
        Private Shared ReadOnly _channelDefinition As New CytoSettings.channel("FWS", Color.Black)

        Public Sub New(ByVal dataConversion As MeasurementSettings.LogConversion, ByRef FWSL As ChannelData_Hardware, ByRef FWSR As ChannelData_Hardware, ByRef cytoSettings As CytoSettings.SolraVikSetting)
            MyBase.New(dataConversion, cytoSettings, FWSL.TimeOfArrival)
            _fwsl = FWSL
            _FWSR = FWSR
        End Sub


        'Create the curvature data of the FWS channel
        Public ReadOnly Property Curvature As Single()
            'Combine the two data FLS,FWS into curv data
            Get
                'If data not loaded yet
                If Equals(Nothing, _curvData) Then
                    ' One computation yields both arrays, so whichever of Data or Curvature is
                    ' read first fills both caches. With caching off, neither is stored.
                    Dim data_curv As Tuple(Of Single(), Single()) = CalculateDataAndCurvature(True)
                    If ChannelData.DO_NOT_CACHE_PULSE_SHAPES Then
                        Return data_curv.Item2
                    Else
                        _data = data_curv.Item1
                        _curvData = data_curv.Item2
                    End If

                End If
                'Return the data
                Return _curvData
            End Get
        End Property


        Public ReadOnly Property CurvatureUnsmoothed As Single()
            Get
                ' Smoothing only affects the summed data, never the curvature. This therefore
                ' returns the same values as Curvature, recomputed on every call.
                Return CalculateDataAndCurvature(True).Item2
            End Get
        End Property

        Public Overrides ReadOnly Property Information As CytoSettings.channel
            Get
                Return _channelDefinition
            End Get
        End Property

        ''' <summary>
        ''' Summed signal after sync and zero repair but without smoothing, unlike the base version,
        ''' which does a plain lookup.
        ''' </summary>
        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                Return CalculateDataAndCurvature(False).Item1
            End Get
        End Property

        ''' <summary>
        ''' Shares the caching path of Curvature.
        ''' </summary>
        Public Overrides ReadOnly Property Data As Single()
            Get
                'If data not loaded yet
                If Equals(Nothing, _data) Then
                    'Combine the two data FLS,FWS into curv data
                    Dim data_curv As Tuple(Of Single(), Single()) = CalculateDataAndCurvature(True)
                    If ChannelData.DO_NOT_CACHE_PULSE_SHAPES Then
                        Return data_curv.Item1
                    Else
                        _data = data_curv.Item1
                        _curvData = data_curv.Item2
                    End If
                End If
                Return _data
            End Get
        End Property
        ''' <summary>
        ''' Spike filtering is applied only to the chosen side, FWSL or otherwise the right side,
        ''' before summing. Both caches are then set regardless of DO_NOT_CACHE_PULSE_SHAPES. The
        ''' right channel's raw array must be at least as long as the left one's, since the left
        ''' length sizes everything.
        ''' </summary>
        Public Sub ForceAlterelSpikeFilter(chan As ChannelTypesEnum, spikeStart As Integer)
            If Not (_data Is Nothing) Then Throw New Exception("Internal Error: Alterel Spike filtering should be called before the first data is loaded!")
            Dim nSamples As Integer = _fwsl.Data_Raw.Length

            Dim castArrL(0 To nSamples - 1) As Single
            Dim castArrR(0 To nSamples - 1) As Single

            ' Both sides are converted with this channel's conversion setting, not with each
            ' side's own setting.
            ConvertByteValuesAndFilterSync(castArrL, _fwsl.Data_Raw, _fwsl.Information.SyncPulseValue, _channelDataConversion)
            ConvertByteValuesAndFilterSync(castArrR, _FWSR.Data_Raw, _FWSR.Information.SyncPulseValue, _channelDataConversion)

            If chan = ChannelTypesEnum.FWSL Then
                AlterelInplaceSpikeFilter(castArrL, spikeStart)
            Else
                AlterelInplaceSpikeFilter(castArrR, spikeStart)
            End If


            Dim data_combined As Single() = New Single(_fwsl.Data_Raw.Length - 1) {}
            Dim curv_data As Single() = New Single(_fwsl.Data_Raw.Length - 1) {}
            Dim fws() As Single = New Single(_fwsl.Data_Raw.Length - 1) {}
            Dim curvAvg As Single = 0.0

            ' Example: L = 30 and R = 50 give a sum of 80 and curvature (50 - 30) / 81 ≈ 0.247.
            ' The +1 makes two zero samples yield 0 instead of a division by zero.
            For i As Integer = 0 To curv_data.Length - 1
                curv_data(i) = castArrL(i) + castArrR(i)
                fws(i) = (castArrR(i) - castArrL(i)) / (curv_data(i) + 1)
                curvAvg += fws(i)
            Next
            ' Subtracting the mean ratio leaves the curvature with a zero average over the pulse.
            curvAvg /= curv_data.Length
            'correct for the average curv (offset)
            For i = 0 To curv_data.Length - 1
                fws(i) -= curvAvg
            Next
            If LegacySmooth Then
                data_combined = LegacySmoothData(curv_data)
            Else
                data_combined = SmoothData(curv_data)
            End If
            _curvData = fws
            _data = data_combined
        End Sub

        ''' <summary>
        ''' Shared computation returning (summed data, curvature). It never applies spike filtering;
        ''' only ForceAlterelSpikeFilter does.
        ''' </summary>
        Private Function CalculateDataAndCurvature(smoothing As Boolean) As Tuple(Of Single(), Single())
            Dim data_combined As Single() = New Single(_fwsl.Data_Raw.Length - 1) {}
            Dim curv_data As Single() = New Single(_fwsl.Data_Raw.Length - 1) {}
            Dim fws() As Single = New Single(_fwsl.Data_Raw.Length - 1) {}
            Dim curvAvg As Single = 0.0

            Dim nSamples As Integer = _fwsl.Data_Raw.Length
            Dim castArrL(0 To nSamples - 1) As Single
            Dim castArrR(0 To nSamples - 1) As Single
            ConvertByteValuesAndFilterSync(castArrL, _fwsl.Data_Raw, _fwsl.Information.SyncPulseValue, _channelDataConversion)
            ConvertByteValuesAndFilterSync(castArrR, _FWSR.Data_Raw, _FWSR.Information.SyncPulseValue, _channelDataConversion)

            For i As Integer = 0 To curv_data.Length - 1
                curv_data(i) = castArrL(i) + castArrR(i)
                fws(i) = (castArrR(i) - castArrL(i)) / (curv_data(i) + 1)
                curvAvg += fws(i)
            Next
            curvAvg /= curv_data.Length
            'correct for the average curv (offset)
            For i = 0 To curv_data.Length - 1
                fws(i) -= curvAvg
            Next
            If smoothing Then
                If LegacySmooth Then
                    data_combined = LegacySmoothData(curv_data)
                Else
                    data_combined = SmoothData(curv_data)
                End If
            Else
                ' Without smoothing, the summed array itself is returned.
                data_combined = curv_data
            End If
            Return New Tuple(Of Single(), Single())(data_combined, fws)
        End Function
        Public Overrides Function ToString() As String
            Return "FWS (combined)"
        End Function


        Public ReadOnly Property FWSR() As ChannelData_Hardware
            Get
                Return _FWSR
            End Get
        End Property

        Public ReadOnly Property FWSL() As ChannelData_Hardware
            Get
                Return _fwsl
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Class to instantiate an actual curvature channel given a FWS curvature channel and a CurvatureInfo
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class ChannelData_Curvature
        Inherits ChannelData
        ''' <summary>
        ''' All data comes from this combined channel, so caching is governed by its Curvature
        ''' property and its flags.
        ''' </summary>
        Dim _FWS_curv_combined As ChannelData_FWSCurvature
        Public Sub New(ByVal cytosettings As CytoSettings.SolraVikSetting, ByVal ch As ChannelData_FWSCurvature, ByVal info As VirtualChannelInfo, ByVal timeOfArrival As Single)
            MyBase.New(cytosettings, timeOfArrival)
            _channelInformation = info
            _FWS_curv_combined = ch
        End Sub

        Public Overrides ReadOnly Property Data As Single()
            Get
                Return _FWS_curv_combined.Curvature
            End Get
        End Property


        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                Return _FWS_curv_combined.CurvatureUnsmoothed
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "Curvature"
        End Function
    End Class

    ''' <summary>
    ''' Combines two channels sample by sample with one operator. The display name is built from
    ''' both channel names and the operator symbol.
    ''' </summary>
    <Serializable()>
    Public Class ChannelData_ratioChannel
        Inherits ChannelData
        Protected Friend _data() As Single
        Public _operation As channelOperator

        Private _firstChannel As ChannelData
        Private _secondChannel As ChannelData

        ''' <summary>
        ''' The enum values index Operators, so their order must match the symbol array.
        ''' </summary>
        Public Enum channelOperator
            division = 0
            product = 1
            sum = 2
            difference = 3
            squaredDifference = 4
        End Enum
        ''' <summary>
        ''' Entries correspond positionally to channelOperator, so adding an operator needs both an
        ''' enum value and a symbol.
        ''' </summary>
        Public Shared Operators() As String = {"/", "*", "+", "-", "(-)^2"}

        Public Sub New(ByVal cytosettings As CytoSettings.SolraVikSetting, ByRef firstChannel As SolraVik.Data.ParticleHandling.Channel.ChannelData, ByRef secondChannel As SolraVik.Data.ParticleHandling.Channel.ChannelData, ByVal operation As channelOperator)
            MyBase.New(cytosettings, firstChannel.TimeOfArrival)
            _operation = operation
            _firstChannel = firstChannel
            _secondChannel = secondChannel

            ' Example: channels named FWS and SWS with division produce the name "FWS / SWS".
            _channelInformation = New CytoSettings.channel(firstChannel.Information.name & " " & Operators(operation) & " " & secondChannel.Information.name, Color.Chartreuse)

        End Sub

        ''' <summary>
        ''' Combines the inputs' unsmoothed arrays on every read without caching.
        ''' </summary>
        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                Return calcData(_firstChannel.Data_mV_unsmoothed, _secondChannel.Data_mV_unsmoothed)
            End Get
        End Property

        Public Overrides ReadOnly Property Data As Single()
            Get
                If _data Is Nothing Then
                    Dim tmp As Single() = calcData(_firstChannel.Data, _secondChannel.Data)
                    If DO_NOT_CACHE_PULSE_SHAPES Then
                        Return tmp
                    Else
                        _data = tmp
                    End If
                End If
                Return _data
            End Get
        End Property

        ''' <summary>
        ''' Output length comes from the first channel, so the second must be at least as long. A
        ''' zero divisor yields 0, e.g. 6/3 = 2 but 6/0 = 0. squaredDifference turns 5 and 2 into 9.
        ''' </summary>
        Private Function calcData(channel1 As Single(), channel2 As Single()) As Single()
            Dim data(0 To channel1.Length - 1) As Single
            Select Case _operation
                Case channelOperator.division
                    For i = 0 To data.Length - 1
                        If channel2(i) <> 0 Then
                            data(i) = channel1(i) / channel2(i)
                        Else
                            data(i) = 0.0
                        End If
                    Next
                Case channelOperator.difference
                    'substract
                    For i = 0 To data.Length - 1
                        data(i) = channel1(i) - channel2(i)
                    Next
                Case channelOperator.sum
                    'sum
                    For i = 0 To data.Length - 1
                        data(i) = channel1(i) + channel2(i)
                    Next
                Case channelOperator.product
                    'product
                    For i = 0 To data.Length - 1
                        data(i) = channel1(i) * channel2(i)
                    Next
                Case channelOperator.squaredDifference
                    For i = 0 To data.Length - 1
                        Dim diff As Single = channel1(i) - channel2(i)
                        data(i) = diff * diff
                    Next
            End Select
            Return data
        End Function

        Public Overrides Function ToString() As String
            ' Uses the inputs' ToString without spaces, unlike the channel name built in the
            ' constructor.
            Return "Ratio: " & _firstChannel.ToString & Operators(_operation) & _secondChannel.ToString
        End Function
    End Class

    ''' <summary>
    ''' Wraps one hardware channel and computes parameters separately for the left and right halves
    ''' of its pulse, caching each half.
    ''' </summary>
    <Serializable()>
    Public Class ChannelData_DualFocus
        Inherits ChannelData
        ''' <summary>
        ''' One parameter array per half, indexed by LeftOrRightHalf. NegativeInfinity marks an
        ''' entry not yet computed.
        ''' </summary>
        Protected Friend _dualParameters()() As Single

        Public Enum LeftOrRightHalf
            LeftHalf = 0
            RightHalf = 1
        End Enum
        Private _baseChannel As ChannelData_Hardware
        Public Sub New(ByVal cytosettings As CytoSettings.SolraVikSetting, ByRef FLRED As Channel.ChannelData_Hardware)
            MyBase.New(cytosettings, FLRED.TimeOfArrival)
            ' Creates the two half slots, which stay Nothing until the first per-half parameter
            ' request.
            ReDim _dualParameters(1)
            _baseChannel = FLRED
        End Sub

        ''' <summary>
        ''' The single-argument form gives the base channel's whole-pulse parameter.
        ''' </summary>
        Default Public Overrides ReadOnly Property Parameter(k As ParameterSelector) As Single
            Get
                Return _baseChannel.Parameter(k)
            End Get
        End Property

        Default Public Overloads ReadOnly Property Parameter(left_right As LeftOrRightHalf, k As ParameterSelector) As Single
            Get
                ' Both halves are allocated together on first use and filled with the sentinel.
                If Equals(_dualParameters(0), Nothing) Then
                    ReDim _dualParameters(0)(ParameterNames.Length - 1)
                    ReDim _dualParameters(1)(ParameterNames.Length - 1)
                    For i As Integer = 0 To _dualParameters(0).Length - 1
                        _dualParameters(0)(i) = Single.NegativeInfinity
                        _dualParameters(1)(i) = Single.NegativeInfinity
                    Next
                End If
                ' A parameter whose real value is negative infinity looks uncomputed, so it is
                ' recalculated on every read.
                If Single.IsNegativeInfinity(_dualParameters(left_right)(k)) Then
                    _dualParameters(left_right)(k) = GetDualParameter(k, left_right)
                End If
                Return _dualParameters(left_right)(k)
            End Get
        End Property

        ''' <summary>
        ''' Splits at floor(length / 2). With 101 samples, left is 0–49 and right is 50–99, so the
        ''' final sample is in neither half. The half's cache array is passed along to GetParameter.
        ''' </summary>
        Private Function GetDualParameter(k As ParameterSelector, left_right As LeftOrRightHalf) As Single
            'The data should be plit in 2
            Dim halfLength As Integer = CInt(Math.Floor(Me.Data.Length / 2))
            'make a half FL
            Dim HalfDataLength As Single() = New Single(halfLength - 1) {}
            If left_right = LeftOrRightHalf.LeftHalf Then
                Array.ConstrainedCopy(Me.Data, 0, HalfDataLength, 0, halfLength)
            Else
                Array.ConstrainedCopy(Me.Data, halfLength, HalfDataLength, 0, halfLength)
            End If
            Return GetParameter(k, HalfDataLength, _dualParameters(left_right))
        End Function


        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                Return _baseChannel.Data_mV_unsmoothed
            End Get
        End Property


        Public Overrides ReadOnly Property Data As Single()
            Get
                Return _baseChannel.Data
            End Get
        End Property

        Public Overrides ReadOnly Property Information As CytoSettings.channel
            Get
                ' A new channel object is created on every read.
                Return New CytoSettings.channel("FL Red Split", Color.OrangeRed)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _baseChannel._channelInformation.Description
        End Function
    End Class

    ''' <summary>
    ''' Fixed view of one half. Parameters come from that half, but Data and Data_mV_unsmoothed
    ''' return the base channel's full, unsplit pulse.
    ''' </summary>
    Public Class ChannelData_DualFocusHalf
        Inherits ChannelData
        Dim _DualFocusChannel As ChannelData_DualFocus
        Dim _half As ChannelData_DualFocus.LeftOrRightHalf

        Public Sub New(ByVal cytosettings As CytoSettings.SolraVikSetting, ByVal ch As ChannelData_DualFocus, ByVal info As VirtualChannelInfo, ByVal half As ChannelData_DualFocus.LeftOrRightHalf)
            MyBase.New(cytosettings, ch.TimeOfArrival)
            _channelInformation = info
            _DualFocusChannel = ch
            _half = half
        End Sub
        Default Public Overrides ReadOnly Property Parameter(k As ParameterSelector) As Single
            Get
                Return _DualFocusChannel.Parameter(_half, k)
            End Get
        End Property

        Public Overrides ReadOnly Property Data As Single()
            Get
                Return _DualFocusChannel.Data
            End Get
        End Property

        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                Return _DualFocusChannel.Data_mV_unsmoothed
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _channelInformation.Description
        End Function
    End Class


    ''' <summary>
    ''' Per-sample HF minus LF. The length comes from the HF channel, so LF must be at least as
    ''' long.
    ''' </summary>
    Public Class ChannelData_HFSubtractChannel
        Inherits ChannelData
        Dim _Ch_HF As ChannelData_Hardware
        Dim _Ch_LF As ChannelData_Hardware
        Dim _data As Single()
        Dim _data_unsmoothed As Single()

        Public Sub New(ByVal cytosettings As CytoSettings.SolraVikSetting, ByVal Ch_HF As ChannelData_Hardware, ByVal Ch_LF As ChannelData_Hardware, ByVal info As VirtualHFSummedChannelInfo)
            MyBase.New(cytosettings, Ch_HF.TimeOfArrival)
            _channelInformation = info
            _Ch_HF = Ch_HF
            _Ch_LF = Ch_LF
        End Sub
        Public ReadOnly Property VirtualInformation As VirtualHFSummedChannelInfo
            Get
                Return CType(_channelInformation, VirtualHFSummedChannelInfo)
            End Get
        End Property
        Public Overrides ReadOnly Property Data As Single()
            Get
                If Equals(Nothing, _data) Then
                    ' With caching off, each Data read inside this loop reconverts the hardware
                    ' channel's whole pulse.
                    Dim res As Single() = New Single(_Ch_HF.Data.Length - 1) {}
                    For i As Integer = 0 To _Ch_HF.Data.Length - 1
                        res(i) = _Ch_HF.Data(i) - _Ch_LF.Data(i)
                    Next
                    If DO_NOT_CACHE_PULSE_SHAPES Then
                        Return res
                    Else
                        _data = res
                    End If
                End If
                Return _data
            End Get
        End Property

        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                ' This cache is filled regardless of DO_NOT_CACHE_PULSE_SHAPES.
                If Equals(Nothing, _data_unsmoothed) Then
                    _data_unsmoothed = New Single(_Ch_HF.Data.Length - 1) {}
                    For i As Integer = 0 To _Ch_HF.Data.Length - 1
                        _data_unsmoothed(i) = _Ch_HF.Data_mV_unsmoothed(i) - _Ch_LF.Data_mV_unsmoothed(i)
                    Next
                End If
                Return _data_unsmoothed
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _channelInformation.name
        End Function
    End Class

    ''' <summary>
    ''' Exposes the LF channel's data unchanged. The HF channel supplies only the time of arrival.
    ''' The constructor takes LF before HF, the reverse of the HF-subtract channel.
    ''' </summary>
    Public Class ChannelData_LFFilteredChannel
        Inherits ChannelData
        Dim _Ch_HF As ChannelData_Hardware
        Dim _Ch_LF As ChannelData_Hardware

        Public Sub New(ByVal cytosettings As CytoSettings.SolraVikSetting, ByVal Ch_LF As ChannelData_Hardware, ByVal Ch_HF As ChannelData_Hardware, ByVal info As VirtualLFFilteredChannelInfo)
            MyBase.New(cytosettings, Ch_HF.TimeOfArrival)
            _channelInformation = info
            _Ch_LF = Ch_LF
            _Ch_HF = Ch_HF
        End Sub
        Public ReadOnly Property VirtualInformation As VirtualLFFilteredChannelInfo
            Get
                Return CType(_channelInformation, VirtualLFFilteredChannelInfo)
            End Get
        End Property
        Public Overrides ReadOnly Property Data As Single()
            Get
                Return _Ch_LF.Data
            End Get
        End Property

        Public Overrides ReadOnly Property Data_mV_unsmoothed As Single()
            Get
                Return _Ch_LF.Data_mV_unsmoothed
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _channelInformation.Description
        End Function
    End Class

End Namespace
