Imports System.ComponentModel
Imports SolraVik.CytoSettings
Imports SolraVik.Data.ParticleHandling
Imports SolraVik.Data.SegmentedData
Imports SolraVik.MeasurementSettings

Namespace Data.Data

    ''' <summary>
    ''' What a data file holds besides the particles of a segmented file. In the old (whole)
    ''' layout, Data holds the particles too (see DataWrapperFunctions.createMultiPlexedData) and
    ''' Images the camera images. The field names are part of the file format.
    ''' </summary>
    <Serializable()>
    Public Class DataFile
        Public MeasurementSettings As Measurement
        Public MeasurementInfo As MeasurementInfo
        Public SolraVikSetting As SolraVikSetting
        Public ReductionInfo As New ReductionInfo
        Public Sets As Cluster()
        Public Data As Byte()
        Public Images As DSP.IIFImage()
        ''' <summary>Header of the segmented file this was read from (Nothing for the old layout).</summary>
        <NonSerialized> Public dfi As SegmentedDataFileHeader
        <NonSerialized> Public path As String
    End Class

    ''' <summary>How and when the measurement ran, with the counts and logs it produced.</summary>
    <Serializable()>
    Public Class MeasurementInfo
        Private _measurementStart As DateTime
        Private _actualMeasureTime As Double
        Private _numberofSavedParticles As Long
        Private _numberOfPictures As Long

        <DisplayName("Start"), Category("Measurement")>
        Public Property MeasurementStart As DateTime
            Get
                Return _measurementStart
            End Get
            Set(value As DateTime)
                _measurementStart = value
            End Set
        End Property

        ''' <summary>Duration of the acquisition in seconds.</summary>
        <DisplayName("Duration"), Category("Measurement"), DataBase.Attributes.Format("0.0")>
        Public Property ActualMeasureTime As Double
            Get
                Return _actualMeasureTime
            End Get
            Set(value As Double)
                _actualMeasureTime = value
            End Set
        End Property

        <DisplayName("Particles"), Category("Measurement")>
        Public Property NumberofSavedParticles As Long
            Get
                Return _numberofSavedParticles
            End Get
            Set(value As Long)
                _numberofSavedParticles = value
            End Set
        End Property

        <DisplayName("Pictures"), Category("Measurement")>
        Public Property NumberOfPictures As Long
            Get
                Return _numberOfPictures
            End Get
            Set(value As Long)
                _numberOfPictures = value
            End Set
        End Property

        ''' <summary>The start the arrival times of the particles count from (as the file is read: MeasurementStart).</summary>
        <Browsable(False)>
        Public ReadOnly Property ActualAcquireStart As DateTime
            Get
                Return MeasurementStart
            End Get
        End Property

        ''' <summary>Seconds after MeasurementStart.</summary>
        Public startFlushTime, startAcquireTime, endAcquireTime As Double
        ''' <summary>Particles that passed the trigger (all counted, also those not saved).</summary>
        Public NumberofParticles_smartTriggered As Long
        ''' <summary>Particles per µL counted by the hardware before the measurement (PIC).</summary>
        Public PreConcentration As Double
        Public GPSData As List(Of GPS.GPSCoordinate)
        Public maxTimeOuts As List(Of DateTime)
        Public RealtimeTuningWarning As Boolean
        Public DetectorBackgroundLevel As New DetectorBackgroundLevels
        Public sensorLogs As New SensorDataPointLogs
    End Class

    ''' <summary>Background level (mV) of each detector, measured before acquisition.</summary>
    <Serializable()>
    Public Class DetectorBackgroundLevels
        Public DetectorBackgrounds As Double() = {}
    End Class

    ''' <summary>
    ''' The auxiliary sensor logs of a measurement. Every public field is a DataPointList (the
    ''' sensor-log export reads them by reflection).
    ''' </summary>
    <Serializable()>
    Public Class SensorDataPointLogs
        Public SystemTemp, SheathTemp, LaserTemp, PMTTemp, BuoyTemp, internalTemperature As DataPointList
        Public intPressure_absolute, intPressure_differential As DataPointList
        Public PICintPressure_absolute, PICintPressure_differential As DataPointList
        ''' <summary>Supply voltage (V) and battery recharge current (mA), as SensorHealthLimits names them.</summary>
        Public ExtSupplyPowerVoltage, IntRecharge As DataPointList
    End Class

    ''' <summary>A named series of time-stamped sensor values.</summary>
    <Serializable()>
    Public Class DataPointList
        <Serializable()>
        Public Class datapoint
            Public time As DateTime
            Public data As Double

            Public Sub New(time As DateTime, data As Double)
                Me.time = time
                Me.data = data
            End Sub
        End Class

        Public Name As String
        Public DataList As New List(Of datapoint)

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return DataList.Count
            End Get
        End Property

        Public Function getMean() As Double
            If DataList.Count = 0 Then Return 0
            Return DataList.Average(Function(p) p.data)
        End Function

        ''' <summary>A table keyed on time with one column named after this list.</summary>
        Public Function getTable() As DataTable
            Dim t As New DataTable(Name)
            t.Columns.Add("Time", GetType(DateTime))
            t.Columns.Add(Name, GetType(Double))
            t.PrimaryKey = {t.Columns(0)}
            For Each p In DataList
                If t.Rows.Find(p.time) Is Nothing Then t.Rows.Add(p.time, p.data)
            Next
            Return t
        End Function
    End Class

    ''' <summary>Where a reduced (subset) data file came from.</summary>
    <Serializable()>
    Public Class ReductionInfo
        Public WasReduced As Boolean
        Public OriginalNumber As Long
        ''' <summary>Size of the source file in MB.</summary>
        Public OriginalSize As Double
        Public ReductionDate As DateTime
        Public SourceFileName As String
        Public TextComment As String
    End Class
End Namespace
