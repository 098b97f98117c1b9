Imports System.Xml.Serialization

Namespace MeasurementSettings

    ''' <summary>
    ''' What to export from data files and how; kept in the user settings and in .c4e files as XML.
    ''' </summary>
    <Serializable()>
    Public Class ExportSettings
        Public Enum ChannelExportMode
            smoothed
            unsmoothed
            rawBytes
        End Enum

        Public OutputDirectory As String = ""
        Public SerialNumber As String = ""
        Public ConfigurationeDate As DateTime
        Public nTasks As Integer
        Public delimiter As String = ","
        Public DecimalSeparator As String = "."
        Public SelectedSets As String() = {}

        Public Summary As Boolean
        Public SensorLogs As Boolean
        Public GpsLog As Boolean
        Public CYZFile As Boolean

        Public ListmodeExport As Boolean
        Public ListMode_csv As Boolean
        Public ListMode_fcs As Boolean
        Public ListMode_mat As Boolean
        Public AdditionalListMode_csv As Boolean
        Public TimeExportMode As ArrivalTimeExportMode = ArrivalTimeExportMode.Relative
        Public SelectedListmodeChannels As String() = {}
        Public SelectedListmodeParameters As String() = {}

        Public RawPulseShapes_csv As Boolean
        Public RawPulseShapes_mat As Boolean
        Public Smoothing As ChannelExportMode = ChannelExportMode.smoothed

        Public MeansPerSetPerFile As Boolean
        Public MeansPerSetPerFile_outputfile As String = ""
        Public AppendStatisticsFile As Boolean
        Public Statistics_csv As Boolean
        Public Statistics_mat As Boolean
        Public Statistics_min As Boolean
        Public Statistics_max As Boolean
        Public Statistics_mean As Boolean = True
        Public Statistics_SD As Boolean
        Public SelectedStatisticsChannels As String() = {}
        Public SelectedStatisticsParameters As String() = {}

        Public IIF As Boolean
        Public IIFZipfile As Boolean
        Public IIFImageFormatType As Guid = Drawing.Imaging.ImageFormat.Jpeg.Guid
        Public IIFBackgroundImage As Boolean
        Public IIFCropped As Boolean
        Public IIFCroppedWithScalebar As Boolean
        Public IIFUncropped As Boolean
        Public IIFUncroppedWithScalebar As Boolean

        Public OverViewImageGenerate As Boolean
        Public OverViewImageOutputFolder As String = ""
        Public OverviewImageFilenamePrefix As String = ""
        Public OverViewImageExportType As Guid = Drawing.Imaging.ImageFormat.Png.Guid
        Public OverViewImageShowScalebar As Boolean
        Public OverViewImageShowId As Boolean
        Public OverViewImageLimitSize As Boolean
        Public OverViewImageTargetWidth As Integer = 1000

        Public Sub New()
        End Sub

        Public Sub New(other As ExportSettings)
            For Each f In GetType(ExportSettings).GetFields()
                Dim v = f.GetValue(other)
                If TypeOf v Is String() Then v = CType(v, String()).Clone()
                f.SetValue(Me, v)
            Next
        End Sub

        Public Shared Sub XmlSerialize(stream As IO.Stream, s As ExportSettings)
            Dim xs As New XmlSerializer(GetType(ExportSettings))
            xs.Serialize(stream, s)
        End Sub

        Public Shared Function XmlDeSerialize(stream As IO.Stream) As ExportSettings
            Dim xs As New XmlSerializer(GetType(ExportSettings))
            Return CType(xs.Deserialize(stream), ExportSettings)
        End Function
    End Class
End Namespace
