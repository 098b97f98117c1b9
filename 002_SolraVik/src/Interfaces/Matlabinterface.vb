' Loads a particle data file when constructed and exposes its split particles as plain arrays and
' matrices for an external numeric environment. It offers per-channel parameter tables, TOF
' values, hardware totals, and a combined feature matrix built from interpolated shapes, FFT
' samples and normalized parameters. Every getter reads DataFileWrapper.SplittedParticles, so each
' returned table has one row per particle in that order. Cluster labels are written back into
' DataFile.Sets and saved to disk. Smart triggering replaces DataFile.Data and rebuilds the
' wrapper, so later getters see only the kept particles. Clear unhooks the assembly resolver added
' in the constructor and drops both objects.
Imports MathNet.Numerics.LinearAlgebra
Imports SolraVik.Data.Data
Imports SolraVik.Data.ParticleHandling.Channel
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.MeasurementSettings
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace Interfaces
Public Class MatlabInterface
    ''' <summary>
    ''' Loaded file, changed in place by saveClustersInDataFile (Sets) and smartTriggerParticles
    ''' (Data).
    ''' </summary>
    Public DataFile As DataFile
    ''' <summary>
    ''' View built over DataFile; it must be rebuilt whenever DataFile.Data changes, as
    ''' smartTriggerParticles does.
    ''' </summary>
    Public DataFileWrapper As Data.DataFileWrapper
    ''' <summary>
    ''' Target path for saveClustersInDataFile; saveClustersInDataFile2 overwrites it, so later
    ''' saves also go to the new path.
    ''' </summary>
    Private _filename As String
    Sub New(ByVal filename As String)
        ' The resolver is registered before loading, so assemblies requested while the file is
        ' read can be matched against ones already loaded.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        _filename = filename
        DataFile = DataFunctions.loadDatafile(filename)
        DataFileWrapper = New Data.DataFileWrapper(DataFile, False)
    End Sub
    Sub Clear() 'Clear ALL
        ' Undoes the constructor's AddHandler; without this the handler keeps this instance
        ' reachable from the AppDomain.
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        DataFile = Nothing
        DataFileWrapper = Nothing
        GC.Collect()
    End Sub

    Public Function GetAllParametersForChannel(channelIndex As Integer, normalize As Boolean, convertToLog As Boolean, parameters As Boolean()) As Matrix(Of Single)
        'gettings all parameters for channel
        'rows are particles, columns are parameters
        Dim pivot As Single(,) = GetAllParametersForChannel(channelIndex, convertToLog, parameters)
        ' Rows are particles and columns are the selected parameters, in ascending parameter
        ' order.
        Dim matr = Matrix(Of Single).Build.DenseOfArray(pivot)

        'normalize
        If normalize Then
            For i = 0 To matr.ColumnCount - 1
                ' Each column is divided by its largest absolute value, e.g. column {-4, 2}
                ' becomes {-1, 0.5}, so values fall in [-1, 1].
                Dim maximum As Double = matr.Column(i).AbsoluteMaximum
                matr.SetColumn(i, matr.Column(i) / CSng(maximum))
            Next
        End If
        Return matr
    End Function
    Public Function GetAllParametersForChannel(channelIndex As Integer, convertToLog As Boolean, parameters As Boolean()) As Single(,)
        ' The mask must have exactly one flag per entry in ChannelData.ParameterNames; otherwise
        ' an exception is thrown.
        If Not parameters.Length = ChannelData.ParameterNames.Length Then Throw New Exception("Number of parameters does not match!")
        Dim nParameters As Integer
        For i = 0 To parameters.Length - 1
            If parameters(i) = True Then nParameters += 1
        Next
        'setting up matrix
        Dim matr(DataFileWrapper.SplittedParticles.Length - 1, nParameters - 1) As Single
        'filling matrix
        For i = 0 To DataFileWrapper.SplittedParticles.Length - 1
            ' k packs the selected parameters into consecutive columns, e.g. mask {True, False,
            ' True} puts parameter 0 in column 0 and parameter 2 in column 1.
            Dim k As Integer = 0
            For j = 0 To ChannelData.ParameterNames.Length - 1
                If parameters(j) Then
                    matr(i, k) = DataFileWrapper.SplittedParticles(i).ChannelData(channelIndex)(CType(j, ChannelData.ParameterSelector))
                    'convert them to log if needed
                    If convertToLog AndAlso Not (j = 6 Or j = 8) Then matr(i, k) = CSng(Math.Log10(matr(i, k)))
                    k += 1
                End If
            Next
        Next
        Return matr
    End Function
    Public Function GetAllParametersForChannel(channel As Integer, parameters As Boolean()) As Single(,)
        Return GetAllParametersForChannel(channel, False, parameters)
    End Function
    Public Function GetAllParametersForChannel(channelIndex As Integer) As Single(,)
        'setting up all parameters.
        Dim parameters(ChannelData.ParameterNames.Length - 1) As Boolean
        For i = 0 To parameters.Length - 1
            parameters(i) = True
        Next
        ' Selects every parameter without log conversion.
        Return GetAllParametersForChannel(channelIndex, False, parameters)
    End Function
    Public Function GetAllTOFs() As Single()
        Dim TOF(DataFileWrapper.SplittedParticles.Length - 1) As Single
        For i = 0 To DataFileWrapper.SplittedParticles.Length - 1
            TOF(i) = DataFileWrapper.SplittedParticles(i).TOF
        Next
        Return TOF
    End Function
    Public Function GetFWS_LR_Totals() As Single(,)
        Dim totals(DataFileWrapper.SplittedParticles.Length - 1, 1) As Single
        For i = 0 To DataFileWrapper.SplittedParticles.Length - 1
            ' Column 0 is the Total of hardware channel 1 and column 1 the Total of hardware
            ' channel 2.
            totals(i, 0) = DataFileWrapper.SplittedParticles(i).ChannelData_Hardware(1)(ChannelData.ParameterSelector.Total)
            totals(i, 1) = DataFileWrapper.SplittedParticles(i).ChannelData_Hardware(2)(ChannelData.ParameterSelector.Total)
        Next
        Return totals
    End Function
    Public Sub saveClustersInDataFile2(ByVal labels As List(Of Integer), filename As String)
        _filename = filename
        saveClustersInDataFile(labels)
    End Sub
    Public Sub saveClustersInDataFile(ByVal labels As List(Of Integer))
        Dim nClusters = 0
        ' Incoming labels are one-based; shifting them to zero-based lets them index the cluster
        ' arrays directly, and the largest shifted label sets the highest cluster index.
        Dim labels2(labels.Count - 1) As Integer
        For ii = 0 To labels.Count - 1
            labels2(ii) = labels(ii) - 1 'take off the one offset!
            If nClusters < labels2(ii) Then nClusters = labels2(ii)
        Next

        'put particle indexes in correct clusters
        Dim ParticleListPerCluster(nClusters) As List(Of Integer)
        'initialize
        For ii = 0 To nClusters
            ParticleListPerCluster(ii) = New List(Of Integer)
        Next
        For ii = 0 To labels2.Length - 1
            ' A particle's index in the labels list is taken as its particle index, e.g. labels
            ' {1, 3, 1} give cluster 0 = {0, 2}, cluster 1 = {} and cluster 2 = {1}.
            ParticleListPerCluster(labels2(ii)).Add(ii)
        Next

        'make cluster with arrays of particleindx
        Dim clusters(nClusters) As Cluster
        For ii = 0 To nClusters
            ' Cluster ids are written one-based again (ii + 1), and label values that never occur
            ' still produce empty clusters.
            clusters(ii) = New Cluster(ii + 1, ParticleListPerCluster(ii).ToArray(), 0)
        Next
        ' Replaces any existing sets before the whole file is serialized to _filename.
        DataFile.Sets = clusters
        Serializing.Serializing.SaveToFile(_filename, DataFile)
    End Sub
    Public Function GetParameterList() As String()
        Dim l As New List(Of String)
        For ii = 0 To ChannelData.ParameterNames.Length - 1
            l.Add(ChannelData.ParameterNames(ii))
        Next
        Return l.ToArray
    End Function
    Public Function GetParameterSelector(i As Integer) As ChannelData.ParameterSelector
        ' The integer is cast straight to the enum with no range check.
        Return CType(i, ChannelData.ParameterSelector)
    End Function
    Public Shared Function getRGBArrayFromImage(ByVal Image As System.Drawing.Image) As Byte(,,)
        ' Redrawing into a fresh 24-bit RGB bitmap fixes the layout at 3 bytes per pixel, whatever
        ' format the source image had.
        Dim objBitmap As New System.Drawing.Bitmap(Image.Width, Image.Height, PixelFormat.Format24bppRgb)
        Dim objGraphics As System.Drawing.Graphics

        'Create a graphics object for the bitmap
        objGraphics = System.Drawing.Graphics.FromImage(objBitmap)

        'Draw the image to the objBitmap
        objGraphics.DrawImage(Image, 0, 0)

        'Dispose of the GDI+ graphics object
        objGraphics.Dispose()

        'Create a specifed area of the bitmap to be locked
        Dim rectLockArea As New Rectangle(0, 0, objBitmap.Width, objBitmap.Height)


        'Create a BitmapData and Lock all pixels to be read
        Dim bmpData As BitmapData = objBitmap.LockBits(rectLockArea, ImageLockMode.ReadWrite, objBitmap.PixelFormat)

        'Create array to store the pixel data
        Dim intByteCount As Integer = Math.Abs(bmpData.Stride) * objBitmap.Height
        ' Stride can exceed width times 3 because rows are padded, e.g. width 5 gives 15 pixel
        ' bytes in a 16-byte row.
        Dim byteValues(intByteCount - 1) As Byte

        'Copy the pixel data into the array
        Marshal.Copy(bmpData.Scan0, byteValues, 0, intByteCount)

        'Adjust the ByteCount to get the number of bytes for each pixel (RGB).
        Dim intByteCount2 As Integer = System.Drawing.Image.GetPixelFormatSize(objBitmap.PixelFormat) \ 8

        Dim RGBValues(objBitmap.Height - 1, objBitmap.Width - 1, intByteCount2 - 1) As Byte

        'Copy the pixel bytes into the three dimensional array
        Dim index As Integer = 0
        For y As Integer = 0 To objBitmap.Height - 1
            ' Each row restarts at y times Stride, which skips the padding bytes at the end of the
            ' previous row.
            index = y * bmpData.Stride
            For x As Integer = 0 To objBitmap.Width - 1
                ' GDI+ stores 24-bit pixels in blue, green, red order, so plane 0 holds blue and
                ' plane 2 holds red.
                RGBValues(y, x, 0) = byteValues(index)
                RGBValues(y, x, 1) = byteValues(index + 1)
                RGBValues(y, x, 2) = byteValues(index + 2)

                index += intByteCount2
            Next
        Next

        'Unlock the bits.
        objBitmap.UnlockBits(bmpData)
        objBitmap.Dispose()

        Return RGBValues
    End Function
    Private Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As System.Reflection.Assembly
        ' Look for Assemblies on AppDomain:
        Dim myAssembly As System.Reflection.Assembly = Nothing
        ' Only the simple name before the first comma is compared, so version, culture and key
        ' token are ignored. If no loaded assembly matches, Nothing is returned and normal
        ' resolution continues.
        Dim assemblyName As String = args.Name.Split(","c)(0)

        For Each loadedAssembly As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            If assemblyName.Equals(loadedAssembly.FullName.Split(","c)(0)) Then
                myAssembly = loadedAssembly
                Exit For
            End If
        Next
        Return myAssembly
    End Function
    Public Function getparticleMatrix(ByVal interpolationlength As Integer, ByVal fftSamples As Integer, ByVal parameters As Boolean()) As Single(,)
        Dim allparticles = DataFileWrapper.SplittedParticles
        Dim nParticles As Integer = allparticles.Length
        ' A one-column placeholder that the first enabled block replaces rather than appends to.
        Dim particleMatr As New MathNet.Numerics.LinearAlgebra.Single.DenseMatrix(nParticles, 1) 'setting up particles...
        'interpolation
        If interpolationlength > 0 Then
            'do interpolation
            Dim vector = allparticles(0).ParticleVector(interpolationlength, Particle.VectorMode.Channel, Particle.NormalizeMode.maximize_between_zero_to_one)
            Dim particleMatr2 As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(nParticles, vector.Length)
            Dim particleMatr3 As New MathNet.Numerics.LinearAlgebra.Single.DenseMatrix(nParticles, vector.Length)
            For i = 0 To allparticles.Length - 1
                particleMatr2.SetRow(i, allparticles(i).ParticleVector(interpolationlength, Particle.VectorMode.Channel, Particle.NormalizeMode.maximize_between_zero_to_one))
            Next
            'convert it to single matrix
            For i = 0 To particleMatr2.RowCount - 1
                For ii = 0 To particleMatr2.ColumnCount - 1
                    particleMatr3(i, ii) = CSng(particleMatr2(i, ii))
                Next
            Next
            particleMatr = particleMatr3
        End If

        'fft transform
        If fftSamples > 0 Then
            ' Width is numberOfVisibleChannels of the first particle times fftSamples.
            Dim particleMatr2 As New MathNet.Numerics.LinearAlgebra.Double.DenseMatrix(nParticles, DataFileWrapper.SplittedParticles(0).numberOfVisibleChannels * fftSamples)
            For i = 0 To allparticles.Length - 1
                particleMatr2.SetRow(i, allparticles(i).ParticleVector(fftSamples, Particle.VectorMode.fft, Particle.NormalizeMode.maximize_between_zero_to_one))
            Next
            ' convert it to single matrix
            Dim particleMatr3 As New MathNet.Numerics.LinearAlgebra.Single.DenseMatrix(nParticles, DataFileWrapper.SplittedParticles(0).numberOfVisibleChannels * fftSamples)

            For i = 0 To particleMatr3.RowCount - 1
                For ii = 0 To particleMatr3.ColumnCount - 1
                    particleMatr3(i, ii) = CSng(particleMatr2(i, ii))
                Next
            Next
            ' append to existing particleMatrix
            If interpolationlength = 0 Then
                particleMatr = particleMatr3
            Else
                particleMatr = particleMatr.Append(particleMatr3)
            End If
        End If

        'get other parameters (FWS, SSS, RED1, RED2, ORG, ORG2, GRE1, GRE2):
        Dim first As Boolean = True
        For i = 0 To DataFileWrapper.CytoSettings.ChannelList.Count - 1
            ' Parameters come log-converted and scaled by absolute maximum, then each column is
            ' divided again by its sample standard deviation.
            Dim particleMatr2 As MathNet.Numerics.LinearAlgebra.Single.DenseMatrix = GetAllParametersForChannel(i, True, True, parameters)
            For ii = 0 To particleMatr2.ColumnCount - 1
                particleMatr2.SetColumn(ii, normalize(particleMatr2.Column(ii).ToArray))
            Next
            ' Only when both shape blocks are off does the first channel replace the placeholder;
            ' every later channel block is appended.
            If first And interpolationlength = 0 And fftSamples = 0 Then
                first = False
                particleMatr = particleMatr2
            Else
                particleMatr = particleMatr.Append(particleMatr2)
            End If
        Next
        Return particleMatr.ToArray
    End Function
    Public Sub smartTriggerParticles(ByVal channel As Integer, ByVal parameter As Integer, ByVal min As Double, ByVal max As Double)
        Dim Ch = DataFileWrapper.CytoSettings.channels(channel)

        'do it manually
        Dim smartTriggerSettings = New SmartTriggerSettings(DataFileWrapper.CytoSettings.ChannelList(channel), CType(parameter, ChannelData.ParameterSelector), CSng(min), CSng(max))
        Dim splittedParticles = DataFileWrapper.SmartTrigger(New SmartTriggerSettings() {smartTriggerSettings}, SmartTriggerCombinationT.SmartTriggerAnd)
        ' The kept particles are re-multiplexed into DataFile.Data, then the wrapper is rebuilt so
        ' SplittedParticles reflects the filtered set.
        DataFile.Data = Data.DataWrapperFunctions.createMultiPlexedData(New List(Of Particle)(splittedParticles), DataFileWrapper.CytoSettings)

        DataFileWrapper = New Data.DataFileWrapper(DataFile, False)
    End Sub
    ''' <summary>
    ''' Scales the array in place and returns the same array.
    ''' </summary>
    Public Shared Function normalize(ByVal d As Double(), ByVal ToVariance As Boolean) As Double()
        '"all or non" normalization
        Dim maximum As Double
        If ToVariance Then
            ' Variance actually returns the square root of the sample variance (divisor n minus
            ' 1).
            maximum = Variance(d)
        Else
            ' Otherwise the divisor is the largest absolute value, e.g. {2, -5, 3} gives 5 and
            ' becomes {0.4, -1, 0.6}.
            If d.Max > Math.Abs(d.Min) Then
                maximum = d.Max
            Else
                maximum = Math.Abs(d.Min)
            End If
        End If
        For i = 0 To d.Length - 1
            d(i) = d(i) / maximum
        Next
        Return d
    End Function
    Private Shared Function Variance(ByVal data As Double()) As Object
        'returns variance X
        Dim avg = mean(data)
        Dim var As Double = 0
        For i = 0 To data.Length - 1
            var = var + ((data(i) - avg) ^ 2)
        Next
        ' The sum of squared deviations is divided by n minus 1, and the square root of the result
        ' is returned.
        var = var / (data.Length - 1)
        Return Math.Sqrt(var)
    End Function
    Private Shared Function mean(ByVal data As Double()) As Double
        Dim av As Double = 0
        For i = 0 To data.Length - 1
            av = av + data(i)
        Next
        Return av / data.Length
    End Function
    Public Shared Function normalize(ByVal d As Single()) As Single()
        '"all or non" normalization
        Dim maximum As Single
        ' Always divides by the sample standard deviation; this single-precision version has no
        ' max-abs mode.
        maximum = Variance(d)
        For i = 0 To d.Length - 1
            d(i) = d(i) / maximum
        Next
        Return d
    End Function
    Private Shared Function Variance(ByVal data As Single()) As Object
        'returns variance X
        Dim avg = mean(data)
        Dim var As Single = 0
        For i = 0 To data.Length - 1
            ' Square roots and powers are computed in Double and narrowed back to Single at each
            ' step.
            var = CSng(var + ((data(i) - avg) ^ 2))
        Next
        var = var / (data.Length - 1)
        Return Math.Sqrt(var)
    End Function
    Private Shared Function mean(ByVal data As Single()) As Single
        Dim av As Single = 0
        For i = 0 To data.Length - 1
            av = av + data(i)
        Next
        Return av / data.Length
    End Function

End Class

End Namespace
