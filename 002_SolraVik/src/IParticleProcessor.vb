' Implements particle processors that each receive a set's particles one at a time through
' ProcessParticle and are then completed by a single Finish call. The outputs are image files in a
' folder or zip, list-mode and pulse-shape rows sent to an IDataWriter, one summary-statistics row
' per set, and reduced cyz files written either segment by segment or all at once. SplitProcessor
' forwards each particle, and the final Finish, to a list of these processors, so one pass over a
' set can feed several outputs. Outputs are prepared in the constructors (headers, zip stream or
' folder, segment saver) and completed in Finish, so Finish must follow the last particle. The
' classes whose Finish calls Dispose keep a disposed flag, so their completing work runs only
' once.
Imports Ionic.Zip
Imports log4net
Imports Utils

''' <summary>
''' Exports the images of the particles in a set, to a directory or to a zip file.
''' </summary>
Public Class IIFProcessor
    Implements IParticleProcessor
    Implements IDisposable

    ''' <summary>
    ''' One logger is shared by all instances. It is named after the declaring type, found through
    ''' reflection on the current method.
    ''' </summary>
    Private Shared ReadOnly _log As ILog = LogManager.GetLogger(Reflection.MethodInfo.GetCurrentMethod().DeclaringType)
    Private datafile As Data.DataFileWrapper
    Private datafileName As String
    Private setName As String
    ''' <summary>
    ''' The GUID is the single source of the image format: Init derives both imageFormat and
    ''' imagefileExtension from it.
    ''' </summary>
    Private imageFormatType As Guid
    Private imageFormat As Drawing.Imaging.ImageFormat
    Private imagefileExtension As String
    ''' <summary>
    ''' Location and base name combine to either "&lt;location&gt;\&lt;base&gt;.zip" or a folder
    ''' "&lt;location&gt;\&lt;base&gt;", depending on exportAsZipfile.
    ''' </summary>
    Private _outputLocation, _outputBaseName As String
    Private _outputDirectory As String
    Private exportAsZipfile As Boolean
    Private exportCropped As Boolean
    Private exportCroppedWithScalebar As Boolean
    Private exportUncropped As Boolean
    Private exportUncroppedWithScalebar As Boolean
    Private exportBackgroundImage As Boolean

    ''' <summary>
    ''' Set only in zip mode. Finish and Dispose close it and reset it to Nothing, so a non-Nothing
    ''' value also means the archive is still open.
    ''' </summary>
    Private zipStream As ZipOutputStream = Nothing

    ''' <summary>
    ''' Init runs from the constructor, so the zip or folder is created and the background image
    ''' exported during construction, and construction can throw.
    ''' </summary>
    Public Sub New(ByVal datafile As Data.DataFileWrapper, setName As String, ByVal imageFormatType As Guid, outputLocation As String, outputBaseName As String,
                   exportAsZipfile As Boolean, exportCropped As Boolean, exportCroppedWithScalebar As Boolean,
                   exportUncropped As Boolean, exportUncroppedWithScalebar As Boolean, exportBackgroundImage As Boolean)

        Me.datafile = datafile
        Me.setName = setName
        Me.imageFormatType = imageFormatType
        _outputLocation = outputLocation
        _outputBaseName = outputBaseName
        Me.exportAsZipfile = exportAsZipfile
        Me.exportCropped = exportCropped
        Me.exportCroppedWithScalebar = exportCroppedWithScalebar
        Me.exportUncropped = exportUncropped
        Me.exportUncroppedWithScalebar = exportUncroppedWithScalebar
        Me.exportBackgroundImage = exportBackgroundImage

        Init()
    End Sub

    ''' <summary>
    ''' Prepares the image format and extension, opens the zip or creates the folder, and optionally
    ''' exports the background image before any particle arrives.
    ''' </summary>
    Public Sub Init()
        imageFormat = New Drawing.Imaging.ImageFormat(imageFormatType)
        imagefileExtension = UImage.ExtensionForType(imageFormatType)

        ' The data file name without its extension prefixes every image file name. It is also the
        ' whole name of the background image file.
        datafileName = System.IO.Path.GetFileNameWithoutExtension(datafile.rawDataFile.path)
        If exportAsZipfile Then
            ' For example, location "C:\out" and base "setA" give "C:\out\setA.zip".
            Dim zipFilename = System.IO.Path.Combine(_outputLocation, _outputBaseName & ".zip")
            zipStream = New ZipOutputStream(zipFilename)
            ' Entries are stored uncompressed and always use Zip64 extensions, so the archive is
            ' not bound by the classic zip size limits.
            zipStream.EnableZip64 = Zip64Option.Always
            zipStream.CompressionMethod = Ionic.Zip.CompressionMethod.None
        Else
            _outputDirectory = System.IO.Path.Combine(_outputLocation, _outputBaseName)
            ' CreateDirectory does nothing if the folder already exists, so repeated exports reuse
            ' it.
            System.IO.Directory.CreateDirectory(_outputDirectory)
        End If

        If exportBackgroundImage Then
            ' Without a background image, nothing is exported for it and no error is raised.
            If datafile.MeasurementSettings.CytoSettings.iif.Background IsNot Nothing Then
                ' This cast sits outside the retry loop, so an image that is not a Bitmap fails at
                ' once instead of being retried.
                Dim img = CType(datafile.MeasurementSettings.CytoSettings.iif.Background, Drawing.Bitmap)

                ' For some reason, export of bg fails sometimes. So try untill it succeeds, or fail after 5 tries
                Dim success = False
                Dim i = 1
                ' Makes up to five attempts. Each one clones the full bitmap rectangle with its
                ' own pixel format and saves the clone, which the Using block disposes.
                While Not success And i <= 5
                    Try
                        Using bgClone As Drawing.Bitmap = img.Clone(New Drawing.Rectangle(0, 0, img.Width, img.Height), img.PixelFormat)
                            ' The particle ID -1 selects background naming in SaveImage: the file
                            ' gets no process or ID suffix, and no "Particle ID" metadata is
                            ' added.
                            SaveImage(bgClone, -1, "Background")
                        End Using

                        success = True
                    Catch ex As Exception
                        _log.Warn(String.Format("Could not export background image, try {0}", i), ex)

                        ' The pause follows every failed attempt, including the fifth, so five
                        ' failures add about 500 ms before the exception.
                        Threading.Thread.Sleep(100) ' Wait a little, it may be locked
                    End Try
                    i += 1
                End While

                ' After five failures the open zip is closed before throwing, so no half-built
                ' archive stays open. In folder mode the created folder is left in place.
                If Not success Then
                    If zipStream IsNot Nothing Then
                        zipStream.Close()
                        zipStream = Nothing
                    End If
                    Throw New Exception("Could not export background image!")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the file name and a metadata list (Datafile, Particle ID for real particles,
    ''' measurement start in round-trip "o" format, Process). It then writes the image either as a
    ''' new zip entry or as a file in the output folder. For example, data file "sample1", process
    ''' "Cropped" and ID 42 give "sample1_Cropped_42" plus the format's extension.
    ''' </summary>
    Private Sub SaveImage(image As Drawing.Image, particleId As Integer, process As String)
        Dim filename As String

        ' Gives "sample1 - 42" for a particle and "sample1 - -1" for the background.
        Dim description As String = String.Format("{0} - {1}", datafileName, particleId)

        Dim imageInfo As List(Of Tuple(Of String, String)) = New List(Of Tuple(Of String, String))
        imageInfo.Add(Tuple.Create("Datafile", datafileName))

        If particleId = -1 Then
            filename = datafileName & imagefileExtension
        Else
            filename = datafileName & "_" & process & "_" & particleId.ToString() & imagefileExtension
            imageInfo.Add(Tuple.Create("Particle ID", particleId.ToString()))
        End If

        imageInfo.Add(Tuple.Create("Date", datafile.MeasurementInfo.MeasurementStart.ToString("o")))
        imageInfo.Add(Tuple.Create("Process", process))

        If exportAsZipfile Then
            ' In zip mode the image is first encoded into memory. Its bytes are then copied into
            ' the entry that PutNextEntry opens.
            Dim ms As New System.IO.MemoryStream
            UImage.SaveToStream(image, imageFormat, "Cytoclus", description, datafile.MeasurementInfo.MeasurementStart, ms, imageInfo)
            ' PutNextEntry ends any previous entry, so each SaveImage call produces exactly one
            ' entry named after the file.
            zipStream.PutNextEntry(filename)
            ms.Seek(0, IO.SeekOrigin.Begin)

            ms.WriteTo(zipStream)
        Else
            UImage.SaveToDisk(image, IO.Path.Combine(_outputDirectory, filename), imageFormat, "CytoClus", description, datafile.MeasurementInfo.MeasurementStart, imageInfo)
        End If
    End Sub

    ''' <summary>
    ''' Particles without an image are ignored. An imaged particle yields up to four files:
    ''' uncropped, uncropped with scalebar, cropped, and cropped with scalebar, each controlled by
    ''' its own flag.
    ''' </summary>
    Public Sub ProcessParticle(particle As Data.ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
        If particle.hasImage Then
            ' The implicit conversion to ImagedParticle is reached only after hasImage is true.
            Dim p As Data.ParticleHandling.ImagedParticle = particle
            Dim origImage As Drawing.Image = p.Image
            ' The particle's own scalebar setting is saved here so the Finally block can restore
            ' it after this method turns it off.
            Dim origScalebar As Boolean = p.ImageHandling.Scalebar
            ' One scale value serves both scalebar variants.
            Dim scale = datafile.CytoSettings.iif.ImageScaleMuPerPixel

            ' Any exception for this particle is logged and swallowed, so the export continues
            ' with the next particle. Files saved before the failure remain.
            Try
                ' 1. Orig export
                If exportUncropped Then SaveImage(origImage, particle.ID, "Uncropped")

                ' 2. Orig export but now with scalebar
                If exportUncroppedWithScalebar Then
                    ' AddScalebar returns a new image, which Using disposes after saving. The
                    ' original particle image is not disposed here.
                    Using uncropped_ScaleImage As Drawing.Image = Data.ParticleHandling.CytoImage.AddScalebar(origImage, scale)
                        SaveImage(uncropped_ScaleImage, particle.ID, "Uncropped_With_Scalebar")
                    End Using
                End If

                ' 3. If crop => (include or with scalebar)
                If exportCropped OrElse exportCroppedWithScalebar Then
                    ' The scalebar is switched off before ProcessedImage is read, so the cropped
                    ' image has none. The scalebar variant adds its own below with AddScalebar.
                    p.ImageHandling.Scalebar = False ' No scalebar needed in this processing step.
                    Dim processedImage As Drawing.Image = p.ImageHandling.ProcessedImage ' Process; crop and rotate

                    ' Only CropOK produces cropped files. Any other crop result skips both cropped
                    ' variants without a log entry.
                    If p.ImageHandling.CropResult = Data.ParticleHandling.CytoImage.CropResultEnum.CropOK Then

                        ' If need to save the cropped image only => export
                        If exportCropped Then SaveImage(processedImage, particle.ID, "Cropped")

                        ' If need to save the cropped image with scale => add scalebar and export
                        If exportCroppedWithScalebar Then
                            Using croppedWithScale_Image As Drawing.Image = Data.ParticleHandling.CytoImage.AddScalebar(processedImage, scale)
                                SaveImage(croppedWithScale_Image, particle.ID, "Cropped_With_Scalebar")
                            End Using
                        End If

                    End If
                End If
            Catch ex As Exception
                _log.Error(String.Format("Could not process image from particle '{0}'", p.ID), ex)
            Finally
                ' Runs after success or failure alike, so the particle's scalebar setting is the
                ' same after export as before.
                p.ImageHandling.Scalebar = origScalebar
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closing the stream completes the archive. Folder mode has nothing to complete. Because the
    ''' field is reset to Nothing, calling Finish and Dispose in any order or repeatedly closes the
    ''' archive once.
    ''' </summary>
    Public Sub Finish() Implements IParticleProcessor.Finish
        If zipStream IsNot Nothing Then
            zipStream.Close()
            zipStream = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If zipStream IsNot Nothing Then
            zipStream.Close()
            zipStream = Nothing
        End If
    End Sub
End Class

''' <summary>
''' Fans each particle and the final Finish out to several processors, so one pass over a set drives
''' several exports.
''' </summary>
Public Class SplitProcessor
    Implements IParticleProcessor

    ''' <summary>
    ''' The caller's list is kept by reference, so later changes to that list change which
    ''' processors are called.
    ''' </summary>
    Private ReadOnly _subProcessors As List(Of IParticleProcessor)

    Public Sub New(subProcs As List(Of IParticleProcessor))
        _subProcessors = subProcs
    End Sub

    ''' <summary>
    ''' Processors are called in list order. An exception from one stops the call for the remaining
    ''' processors for that particle.
    ''' </summary>
    Public Sub ProcessParticle(p As Data.ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
        For Each processor In _subProcessors
            processor.ProcessParticle(p)
        Next
    End Sub

    ''' <summary>
    ''' If one Finish throws, the processors after it in the list are not finished.
    ''' </summary>
    Public Sub Finish() Implements IParticleProcessor.Finish
        For Each processor In _subProcessors
            processor.Finish()
        Next
    End Sub
End Class

''' <summary>
''' Writes one row per particle to an IDataWriter. Each row holds the ID, then optional sample
''' length and arrival time, then every parameter selected per channel in the list-mode table.
''' </summary>
Public Class ListmodeExporter
    Implements IParticleProcessor

    Private ReadOnly datafile As Data.DataFileWrapper
    Private ReadOnly dataWriter As IDataWriter
    ''' <summary>
    ''' Indexed (parameter, channel): the first index is a ParameterSelector value, the second a
    ''' channel index into ChannelList and particle.ChannelData.
    ''' </summary>
    Private ReadOnly listmodeTable As Boolean(,)
    Private ReadOnly arrivalTimeExportMode As MeasurementSettings.ArrivalTimeExportMode
    Private ReadOnly startAcquire As DateTime
    ''' <summary>
    ''' Each of these two flags is set if any channel enables that parameter. Both values are then
    ''' written once per row, not once per channel.
    ''' </summary>
    Private ReadOnly _exportArrivalTime As Boolean
    Private ReadOnly _exportSampleLength As Boolean

    Public Sub New(datafile As Data.DataFileWrapper,
                   arrivalTimeExportMode As MeasurementSettings.ArrivalTimeExportMode,
                   dataWriter As IDataWriter,
                   lmTable As Boolean(,))
        Me.datafile = datafile
        Me.dataWriter = dataWriter
        Me.arrivalTimeExportMode = arrivalTimeExportMode
        Me.startAcquire = datafile.MeasurementInfo.ActualAcquireStart
        listmodeTable = lmTable

        ' Scans every channel column of the table for the two per-particle parameters.
        For i As Integer = 0 To listmodeTable.GetLength(1) - 1
            If listmodeTable(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival, i) Then
                _exportArrivalTime = True
            End If

            If listmodeTable(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength, i) Then
                _exportSampleLength = True
            End If
        Next

        ' Headers are written from the constructor, so the writer must accept columns as soon as
        ' this object is created.
        WriteHeaders()
    End Sub

    ''' <summary>
    ''' The column order set here (ID, sample length, arrival time, then channel by channel and
    ''' parameter by parameter) must match the value order in ProcessParticle exactly, or values
    ''' land under the wrong headers.
    ''' </summary>
    Public Sub WriteHeaders()
        dataWriter.AddColumn("Particle ID", DataWriterColumnType.Id)
        If _exportSampleLength Then dataWriter.AddColumn("Sample Length", DataWriterColumnType.NormalValue)
        If _exportArrivalTime Then dataWriter.AddColumn("Arrival Time", DataWriterColumnType.Time)

        For channelId As Integer = 0 To listmodeTable.GetLength(1) - 1
            For i As Integer = 0 To listmodeTable.GetLength(0) - 1
                ' Because Not binds more loosely than "=", this reads as Not (i = TimeOfArrival)
                ' And Not (i = SampleLength). The two parameters are skipped because they already
                ' have their own columns.
                If Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival And Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength Then
                    If listmodeTable(i, channelId) Then
                        ' Each header is the channel's ToString followed by a space and the
                        ' parameter name.
                        dataWriter.AddColumn(String.Format("{0} {1}", datafile.CytoSettings.ChannelList(channelId).ToString(),
                                                           Data.ParticleHandling.Channel.ChannelData.ParameterNames(i)),
                                             DataWriterColumnType.NormalValue)
                    End If
                End If
            Next
        Next

        dataWriter.WriteHeaders()
    End Sub

    Public Sub ProcessParticle(particle As Data.ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
        ' A Nothing particle produces no row at all.
        If particle IsNot Nothing Then
            dataWriter.AddValue(particle.ID)
            If _exportSampleLength Then dataWriter.AddValue(particle.Length)
            If _exportArrivalTime Then
                ' Relative writes the plain relative value. The other two modes pass the
                ' acquisition start to the particle's default property and differ only in the time
                ' format string.
                Select Case arrivalTimeExportMode
                    Case MeasurementSettings.ArrivalTimeExportMode.Relative
                        dataWriter.AddValue(particle.TimeOfArrivalRelative)
                    Case MeasurementSettings.ArrivalTimeExportMode.TimeOfDay
                        dataWriter.AddTimeValue(particle(startAcquire), "HH:mm:ss.fff")
                    Case MeasurementSettings.ArrivalTimeExportMode.DateTime
                        dataWriter.AddTimeValue(particle(startAcquire), "yyyy-MM-dd HH:mm:ss.fff")
                    Case Else
                        ' The exception is raised after the ID and sample length values for this
                        ' row have already been added.
                        Throw New Exception(String.Format("Unsupported arrival time export mode: '{0}'", arrivalTimeExportMode))
                End Select
            End If

            For channelId As Integer = 0 To listmodeTable.GetLength(1) - 1
                For i As Integer = 0 To listmodeTable.GetLength(0) - 1
                    If Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival And Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength Then
                        If listmodeTable(i, channelId) Then
                            ' Values are read from the same channel and parameter positions that
                            ' WriteHeaders used, in the same loop order.
                            dataWriter.AddValue(particle.ChannelData(channelId)(i))
                        End If
                    End If
                Next
            Next
            dataWriter.WriteValues()
        End If
    End Sub

    ''' <summary>
    ''' Finish has no guard, so each call closes the writer again.
    ''' </summary>
    Public Sub Finish() Implements IParticleProcessor.Finish
        dataWriter.Close()
    End Sub
End Class

''' <summary>
''' Writes each particle's pulse shapes as rows, one row per sample index, with the particle ID
''' followed by one value per channel. Two separator rows follow each particle.
''' </summary>
Public Class PulseShapes
    Implements IParticleProcessor
    Implements IDisposable

    Private disposedValue As Boolean ' To detect redundant calls

    Private _wrtr As IDataWriter
    Private _exportMode As MeasurementSettings.ExportSettings.ChannelExportMode

    ''' <summary>
    ''' Header columns come from the channels list, while row values come from p.ChannelData. Both
    ''' must have the same count and order for values to sit under their headers.
    ''' </summary>
    Public Sub New(wrtr As IDataWriter, channels As List(Of CytoSettings.ChannelWrapper), expMode As MeasurementSettings.ExportSettings.ChannelExportMode)
        _wrtr = wrtr
        _exportMode = expMode
        PrepareHeaders(channels)
    End Sub

    Public Sub ProcessParticle(p As Data.ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
        ' Raw mode writes each hardware channel's raw samples. Other modes write either the
        ' unsmoothed mV data or Data.
        If _exportMode = MeasurementSettings.ExportSettings.ChannelExportMode.rawBytes Then
            ' The number of rows comes from channel 0's Data length, so every other channel's
            ' array must be at least that long.
            For i = 0 To p.ChannelData(0).Data.Length - 1
                _wrtr.AddValue(p.ID)
                For ch = 0 To p.ChannelData.Length - 1
                    ' TryCast yields Nothing for a channel that is not hardware data. Such a
                    ' channel, or one without raw data, gets an empty string cell.
                    Dim cdh As Data.ParticleHandling.Channel.ChannelData_Hardware = TryCast(p.ChannelData(ch), Data.ParticleHandling.Channel.ChannelData_Hardware)
                    If cdh IsNot Nothing AndAlso cdh.Data_Raw IsNot Nothing Then
                        _wrtr.AddValue(cdh.Data_Raw(i))
                    Else
                        _wrtr.AddValue("")
                    End If
                Next
                _wrtr.WriteValues()
            Next
        Else
            ' VB bounds are inclusive, so an upper bound of Length - 1 gives exactly one array
            ' slot per channel.
            Dim data(p.ChannelData.Length - 1)() As Single
            If _exportMode = MeasurementSettings.ExportSettings.ChannelExportMode.unsmoothed Then
                For ch = 0 To p.ChannelData.Length - 1
                    data(ch) = p.ChannelData(ch).Data_mV_unsmoothed
                Next
            Else
                For ch = 0 To p.ChannelData.Length - 1
                    data(ch) = p.ChannelData(ch).Data
                Next
            End If

            ' Same row layout as the raw branch, but reading from the arrays chosen just above.
            For i = 0 To p.ChannelData(0).Data.Length - 1
                _wrtr.AddValue(p.ID)
                For ch = 0 To p.ChannelData.Length - 1
                    _wrtr.AddValue(data(ch)(i))
                Next
                _wrtr.WriteValues()
            Next
        End If

        'Write an empty line between particles
        Dim empty(p.ChannelData.Length) As Integer
        ' The empty array was declared with upper bound ChannelData.Length, so it holds Length + 1
        ' zeros: one for the ID column and one per channel. With 4 channels, each separator row
        ' has 5 zeros.
        _wrtr.AddValues(empty)
        _wrtr.WriteValues()
        _wrtr.AddValues(empty)
        _wrtr.WriteValues()
    End Sub

    ''' <summary>
    ''' Routes through Dispose, so the writer is closed once even if Finish and Dispose are both
    ''' called.
    ''' </summary>
    Public Sub Finish() Implements IParticleProcessor.Finish
        Me.Dispose()
    End Sub

    Private Sub FinishImplementation()
        _wrtr.Close()
    End Sub

    ''' <summary>
    ''' Writes the ID column plus one column per channel, named by the channel's ToString, and
    ''' commits the headers.
    ''' </summary>
    Private Sub PrepareHeaders(channels As List(Of CytoSettings.ChannelWrapper))
        _wrtr.AddColumn("Particle ID", DataWriterColumnType.Id)
        For Each ch In channels
            _wrtr.AddColumn(ch.ToString(), DataWriterColumnType.NormalValue)
        Next
        _wrtr.WriteHeaders()
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag is set even when disposing is False, but the writer is closed only on the
        ' disposing path.
        If Not Me.disposedValue Then
            If disposing Then
                FinishImplementation()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

End Class

''' <summary>
''' Gathers running min, max, mean and SD per selected parameter over a set's particles. At Finish
''' it appends one row (file, set, count, concentration, statistics) to a CSV writer that several
''' instances may share.
''' </summary>
Public Class SetStatistics
    Implements IParticleProcessor
    Implements IDisposable

    ''' <summary>
    ''' The writer may be shared by several instances, one per set, so header writing and row
    ''' writing lock on it.
    ''' </summary>
    Private ReadOnly _exporter As CSV_Writer
    Private ReadOnly _setName As String
    Private ReadOnly _cyzFilename As String
    Private ReadOnly _listmodeTable As Boolean(,)
    ''' <summary>
    ''' Counts the particles seen. It drives both the Count column and the derived concentration.
    ''' </summary>
    Private _particleCount As Integer
    Private _exportMin As Boolean
    Private _exportMax As Boolean
    Private _exportMean As Boolean
    Private _exportSD As Boolean
    Private _SampleLengthStats As RunningStats
    Private _ArrivalTimeStats As RunningStats
    ''' <summary>
    ''' One RunningStats per selected (channel, parameter) pair other than sample length and arrival
    ''' time, indexed in the table's loop order.
    ''' </summary>
    Private _ChannelStats() As RunningStats
    ''' <summary>
    ''' The whole file's particle count and concentration. The set's concentration is scaled from
    ''' them in FinishImpl.
    ''' </summary>
    Private _allParticlesCount As Long
    Private _allParticlesConcentration As Double

    ''' <summary>
    ''' The header is written only by the first instance that finds HeadersWritten false. Later
    ''' instances sharing the writer skip it, so every row must use the same column layout.
    ''' </summary>
    Public Sub WriteHeaders(settings As CytoSettings.SolraVikSetting)
        SyncLock _exporter
            If Not _exporter.HeadersWritten() Then
                _exporter.AddColumn("Filename", DataWriterColumnType.NormalValue)
                _exporter.AddColumn("Set", DataWriterColumnType.NormalValue)
                _exporter.AddColumn("Count", DataWriterColumnType.NormalValue)
                _exporter.AddColumn("Concentration", DataWriterColumnType.NormalValue)
                ' Only channel column 0 of the table decides whether sample-length and
                ' arrival-time columns exist.
                If _listmodeTable(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength, 0) Then
                    If _exportMin Then _exporter.AddColumn("Min Samplelength", DataWriterColumnType.NormalValue)
                    If _exportMax Then _exporter.AddColumn("Max Samplelength", DataWriterColumnType.NormalValue)
                    If _exportMean Then _exporter.AddColumn("Mean Samplelength", DataWriterColumnType.NormalValue)
                    If _exportSD Then _exporter.AddColumn("SD Samplelength", DataWriterColumnType.NormalValue)
                End If
                If _listmodeTable(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival, 0) Then
                    If _exportMin Then _exporter.AddColumn("Min Arrivaltime", DataWriterColumnType.NormalValue)
                    If _exportMax Then _exporter.AddColumn("Max Arrivaltime", DataWriterColumnType.NormalValue)
                    If _exportMean Then _exporter.AddColumn("Mean Arrivaltime", DataWriterColumnType.NormalValue)
                    If _exportSD Then _exporter.AddColumn("SD Arrivaltime", DataWriterColumnType.NormalValue)
                End If

                For channelId As Integer = 0 To _listmodeTable.GetLength(1) - 1
                    For i As Integer = 0 To _listmodeTable.GetLength(0) - 1
                        If Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival And Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength Then
                            If _listmodeTable(i, channelId) Then
                                If _exportMin Then _exporter.AddColumn("Min" & " " & settings.ChannelList(channelId).ToString() & " " & Data.ParticleHandling.Channel.ChannelData.ParameterNames(i), DataWriterColumnType.NormalValue)
                                If _exportMax Then _exporter.AddColumn("Max" & " " & settings.ChannelList(channelId).ToString() & " " & Data.ParticleHandling.Channel.ChannelData.ParameterNames(i), DataWriterColumnType.NormalValue)
                                If _exportMean Then _exporter.AddColumn("Mean" & " " & settings.ChannelList(channelId).ToString() & " " & Data.ParticleHandling.Channel.ChannelData.ParameterNames(i), DataWriterColumnType.NormalValue)
                                If _exportSD Then _exporter.AddColumn("SD" & " " & settings.ChannelList(channelId).ToString() & " " & Data.ParticleHandling.Channel.ChannelData.ParameterNames(i), DataWriterColumnType.NormalValue)
                            End If
                        End If
                    Next
                Next
                _exporter.WriteHeaders()
            End If
        End SyncLock
    End Sub

    Public Sub New(exp As CSV_Writer, settings As CytoSettings.SolraVikSetting, cyzFilename As String, setName As String, exportMin As Boolean, exportMax As Boolean, exportMean As Boolean, exportSD As Boolean, listmodeTable(,) As Boolean,
                   allParticlesCount As Long, allParticlesConcentration As Double)
        _exporter = exp
        _setName = setName
        ' Only the file name, without its directory, goes into the Filename column.
        _cyzFilename = IO.Path.GetFileName(cyzFilename)
        _listmodeTable = listmodeTable
        _exportMin = exportMin
        _exportMax = exportMax
        _exportMean = exportMean
        _exportSD = exportSD
        _allParticlesCount = allParticlesCount
        _allParticlesConcentration = allParticlesConcentration

        WriteHeaders(settings)

        ' These stats objects are created only when enabled. Their being Nothing is what
        ' ProcessParticle and FinishImpl test.
        If listmodeTable(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength, 0) Then
            _SampleLengthStats = New RunningStats()
        End If
        If listmodeTable(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival, 0) Then
            _ArrivalTimeStats = New RunningStats()
        End If

        ' Counts the selected pairs. For example, channel 0 with parameters A and B plus channel 1
        ' with A gives 3 slots: 0 = ch0 A, 1 = ch0 B, 2 = ch1 A.
        Dim channelCount = 0
        For channelId As Integer = 0 To listmodeTable.GetLength(1) - 1
            For i As Integer = 0 To listmodeTable.GetLength(0) - 1
                If Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival And Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength Then
                    If listmodeTable(i, channelId) Then
                        channelCount += 1
                    End If
                End If
            Next
        Next
        _particleCount = 0
        ' With no selected pairs, ReDim with bound -1 makes an empty array, so no channel
        ' statistics are kept.
        ReDim _ChannelStats(channelCount - 1)
        For i As Integer = 0 To _ChannelStats.Length - 1
            _ChannelStats(i) = New RunningStats()
        Next
    End Sub

    Public Sub ProcessParticle(p As SolraVik.Data.ParticleHandling.Particle) Implements SolraVik.IParticleProcessor.ProcessParticle
        If _SampleLengthStats IsNot Nothing Then
            ' Sample length and arrival time are both read from ChannelData(0), matching the
            ' channel-0 test used for the headers.
            _SampleLengthStats.Push(p.ChannelData(0)(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength))
        End If
        If _ArrivalTimeStats IsNot Nothing Then
            _ArrivalTimeStats.Push(p.ChannelData(0)(Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival))
        End If

        ' The running counter walks the table in the same order as the constructor, so each pair
        ' updates its own RunningStats slot.
        Dim channelCount = 0
        For channelId As Integer = 0 To _listmodeTable.GetLength(1) - 1
            For i As Integer = 0 To _listmodeTable.GetLength(0) - 1
                If Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.TimeOfArrival And Not i = Data.ParticleHandling.Channel.ChannelData.ParameterSelector.SampleLength Then
                    If _listmodeTable(i, channelId) Then
                        _ChannelStats(channelCount).Push(p.ChannelData(channelId)(i))
                        channelCount += 1
                    End If
                End If
            Next
        Next

        _particleCount += 1
    End Sub

    ''' <summary>
    ''' Goes through Dispose, so the result row is written once.
    ''' </summary>
    Public Sub Finish() Implements SolraVik.IParticleProcessor.Finish
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' The row is built under the lock so rows from instances sharing the writer cannot interleave.
    ''' </summary>
    Private Sub FinishImpl()
        SyncLock _exporter
            _exporter.AddValue(_cyzFilename)
            _exporter.AddValue(_setName)
            _exporter.AddValue(_particleCount)
            ' The set's share of the total count scales the total concentration. For example, 250
            ' of 5000 particles at 1000 gives 50. Because this is Double arithmetic, a total count
            ' of 0 gives Infinity or NaN rather than an exception.
            _exporter.AddValue(_particleCount * _allParticlesConcentration / _allParticlesCount)

            If _SampleLengthStats IsNot Nothing Then
                ' Statistics with no pushed values give Min = Double.MaxValue, Max =
                ' Double.MinValue, and 0 for Mean and SD.
                If _exportMin Then _exporter.AddValue(_SampleLengthStats.Min())
                If _exportMax Then _exporter.AddValue(_SampleLengthStats.Max())
                If _exportMean Then _exporter.AddValue(_SampleLengthStats.Mean())
                If _exportSD Then _exporter.AddValue(_SampleLengthStats.StandardDeviation())
            End If
            If _ArrivalTimeStats IsNot Nothing Then
                If _exportMin Then _exporter.AddValue(_ArrivalTimeStats.Min())
                If _exportMax Then _exporter.AddValue(_ArrivalTimeStats.Max())
                If _exportMean Then _exporter.AddValue(_ArrivalTimeStats.Mean())
                If _exportSD Then _exporter.AddValue(_ArrivalTimeStats.StandardDeviation())
            End If

            For i As Integer = 0 To _ChannelStats.Length - 1
                If _exportMin Then _exporter.AddValue(_ChannelStats(i).Min())
                If _exportMax Then _exporter.AddValue(_ChannelStats(i).Max())
                If _exportMean Then _exporter.AddValue(_ChannelStats(i).Mean())
                If _exportSD Then _exporter.AddValue(_ChannelStats(i).StandardDeviation())
            Next
            _exporter.WriteValues()
        End SyncLock
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the disposing path writes the row. The flag blocks a second row.
        If Not Me.disposedValue Then
            If disposing Then
                FinishImpl()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub

    ' Computes the statistics of a numeric stream one sample at a time.
    ' Good for large data sets.
    Public Class RunningStats
        ' Initialize
        ' Add variable values one at a time using Push() method
        ' Use Mean(), Variance() and StandardDeviation() 

        Dim m_n As Integer = 0
        ''' <summary>
        ''' The "old" values carry the previous mean and sum of squared deviations. The "new" values
        ''' hold the latest result that Mean and Variance read.
        ''' </summary>
        Dim m_oldM, m_newM, m_oldS, m_newS As Double
        ''' <summary>
        ''' Min and max start at the extreme values, so the first pushed value replaces both.
        ''' </summary>
        Dim m_min As Double = Double.MaxValue
        Dim m_max As Double = Double.MinValue

        ''' <summary>
        ''' Updates count, min, max, mean and the sum of squared deviations in one pass, without
        ''' storing samples. For example, pushing 2, 4, 6 gives M = 2, 3, 4 and S = 0, 2, 8, so the
        ''' variance is 8 / 2 = 4 and the SD is 2.
        ''' </summary>
        Public Sub Push(ByVal x As Double)
            m_n += 1

            If x < m_min Then
                m_min = x
            End If

            If x > m_max Then
                m_max = x
            End If

            ' See Knuth TAOCP vol 2, 3rd edition, page 232
            If (m_n = 1) Then
                m_oldM = x
                m_newM = x
                m_oldS = 0.0
            Else
                ' Mean moves toward x by the difference divided by the new count.
                m_newM = m_oldM + (x - m_oldM) / m_n
                m_newS = m_oldS + (x - m_oldM) * (x - m_newM)

                ' set up for next iteration
                m_oldM = m_newM
                m_oldS = m_newS
            End If
        End Sub

#Region " Measures "

        Public Function NumDataValues() As Integer
            Return m_n
        End Function

        Public Function Mean() As Double
            ' After one push, m_newM equals that value. With no pushes the mean is reported as 0.
            Return If(m_n > 0, m_newM, 0.0)
        End Function

        Public Function Min() As Double
            Return m_min
        End Function

        Public Function Max() As Double
            Return m_max
        End Function

        Public Function Variance() As Double
            ' Sample variance divides by n - 1. Fewer than two values give 0, so m_newS is never
            ' read before it is first set.
            Return If((m_n > 1), m_newS / (m_n - 1), 0.0)
        End Function

        Public Function StandardDeviation() As Double
            Return Math.Sqrt(Variance())
        End Function

#End Region

    End Class


End Class

''' <summary>
''' Streams a set's particles into a new segmented cyz file. All particles, and separately the
''' imaged ones, are batched into segments through one shared saver. Finish flushes the data and
''' writes updated file metadata.
''' </summary>
Public Class WriteSegmentedCyzFile
    Implements IParticleProcessor
    Implements IDisposable

    Private disposedValue As Boolean ' To detect redundant calls

    Private ReadOnly _outputFileName As String
    Private ReadOnly _setName As String
    Private ReadOnly _origDfw As Data.DataFileWrapper
    Private ReadOnly _startAcquire As DateTime

    Private ReadOnly _segmentSaver As Data.SegmentedData.SynchDataSegmentSaver
    ''' <summary>
    ''' Both processors feed the same saver. Every particle goes to the first; particles with an
    ''' image also go to the second.
    ''' </summary>
    Private ReadOnly _partProcessor, _imgPartProcessor As Data.SegmentedData.BigDataProcessor

    Public Sub New(outputfileName As String, origDfw As Data.DataFileWrapper, setName As String)
        _outputFileName = outputfileName
        _origDfw = origDfw
        _setName = setName
        _startAcquire = _origDfw.MeasurementInfo.ActualAcquireStart

        _segmentSaver = New Data.SegmentedData.SynchDataSegmentSaver(_outputFileName)
        ' The particle segment type follows the original measurement's SmartTriggeringEnabled
        ' setting.
        Dim dataSegType = If(origDfw.MeasurementSettings.SmartTriggeringEnabled, Data.SegmentedData.DataSegmentType.TriggeredParticleData,
                                                                             Data.SegmentedData.DataSegmentType.CytometerParticleData)
        _partProcessor = New Data.SegmentedData.BigDataProcessor(dataSegType, 1000, _segmentSaver)
        _imgPartProcessor = New Data.SegmentedData.BigDataProcessor(Data.SegmentedData.DataSegmentType.IIFParticleData, 100, _segmentSaver)
    End Sub

    Public Sub ProcessParticle(p As Data.ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
        ' The particle's default property, given the acquisition start, supplies the time argument
        ' for the stored record.
        _partProcessor.add(New Data.SegmentedData.RawParticle(p, p.ID, Nothing, p(_startAcquire)))

        If p.hasImage Then
            _imgPartProcessor.add(New Data.SegmentedData.RawIIFParticle(p, Nothing, p(_startAcquire)))
        End If
    End Sub

    Public Sub Finish() Implements IParticleProcessor.Finish
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Order matters: both processors write their partial batches, the saver flushes segments, then
    ''' the metadata is written and the file finalized. The saver is disposed even if a step throws.
    ''' </summary>
    Public Sub FinishImpl()
        Try
            _imgPartProcessor.writeRemaindertoPBuf()
            _partProcessor.writeRemaindertoPBuf()
            _segmentSaver.FlushSegmentsToDisk()

            ' A new wrapper is built from the original file's path. Its DataFile is edited and
            ' written as the reduced file's info.
            Dim dfw = New Data.DataFileWrapper(_origDfw.rawDataFile.path, False)
            Dim df As Data.Data.DataFile = dfw.rawDataFile
            ' The particle counters of both processors give the new totals of saved particles and
            ' images.
            UpdateMetaDataForReduction(df, _origDfw.rawDataFile.path, _setName, _partProcessor.ParticleCounter, _imgPartProcessor.ParticleCounter)
            _segmentSaver.WriteDataFileInfo(df)
            _segmentSaver.FinalizeDataFile()
        Finally
            _segmentSaver.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Records the reduction details and the new counts in the DataFile before it is written, and
    ''' removes the cluster sets.
    ''' </summary>
    Private Sub UpdateMetaDataForReduction(ByRef df As Data.Data.DataFile, origFilename As String, setName As String, newTotalParticles As Long, newTotalImages As Long)
        Dim ri = df.ReductionInfo
        ' The original count is kept once set. A fresh file saved with 12000 particles records
        ' 12000, while a file already reduced from 50000 keeps 50000.
        df.ReductionInfo.OriginalNumber = If(ri.OriginalNumber <> 0, ri.OriginalNumber, df.MeasurementInfo.NumberofSavedParticles)
        ' Bytes divided by 1048576 give mebibytes. For example, 5,242,880 bytes become 5.
        df.ReductionInfo.OriginalSize = My.Computer.FileSystem.GetFileInfo(origFilename).Length / 1048576 ' In [MB]
        df.ReductionInfo.ReductionDate = Now()
        df.ReductionInfo.SourceFileName = My.Computer.FileSystem.GetFileInfo(origFilename).Name
        df.ReductionInfo.TextComment = "Reduced in CytoClus 4"
        df.ReductionInfo.WasReduced = True
        df.MeasurementInfo.NumberofSavedParticles = newTotalParticles
        df.MeasurementInfo.NumberOfPictures = newTotalImages

        ' === Cluster info ====================================================================================================================
        If df.sets IsNot Nothing AndAlso df.sets.Length > 0 Then
            ' Cluster information is not supported when exporting subsets: the clusters index the
            ' original's particles, so the reduced file gets none.
            df.Sets = Nothing
        End If
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the disposing path runs FinishImpl. The flag keeps a second Finish or Dispose from
        ' finalizing the file again.
        If Not Me.disposedValue Then
            If disposing Then
                FinishImpl()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
End Class

''' <summary>
''' Collects a set's particles in memory and writes them as a subset cyz file in one call at Finish.
''' </summary>
Public Class WriteNonSegmentedCyzFile
    Implements IParticleProcessor
    Implements IDisposable

    Private disposedValue As Boolean ' To detect redundant calls
    Private ReadOnly _outputfileName As String
    Private ReadOnly _origDfw As Data.DataFileWrapper
    Private ReadOnly _setName As String
    ''' <summary>
    ''' Every particle is held until Finish, so memory use grows with the size of the set.
    ''' </summary>
    Private _particles As List(Of Data.ParticleHandling.Particle)

    Public Sub New(outputfileName As String, origDfw As Data.DataFileWrapper, setName As String)
        Me._outputfileName = outputfileName
        Me._origDfw = origDfw
        Me._setName = setName
        _particles = New List(Of Data.ParticleHandling.Particle)()
    End Sub

    Public Sub ProcessParticle(p As Data.ParticleHandling.Particle) Implements IParticleProcessor.ProcessParticle
        _particles.Add(p)
    End Sub

    Public Sub Finish() Implements IParticleProcessor.Finish
        Me.Dispose()
    End Sub

    Private Sub FinishImpl()
        ' The subset comment written into the file includes the set name.
        Data.DataWrapperFunctions.writeSubsetCyzFile(_origDfw.rawDataFile.path, _origDfw, _particles, _outputfileName, $"Reduced in CytoClus to set: '{_setName}'")
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' FinishImpl runs once, on the first Finish or Dispose. Later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                FinishImpl()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
End Class
