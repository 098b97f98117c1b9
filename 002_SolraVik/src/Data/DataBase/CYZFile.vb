' Wraps a .cyz file found under a root directory and keeps three values read from it: its
' measurement settings, its measurement info and the instrument serial number. The path
' constructor stores the location through the base class and then calls Init, which loads the file
' once. The copy constructor takes all three values from another instance without reading the file
' again.
Imports SolraVik.Data
Imports SolraVik.MeasurementSettings

Namespace Data.DataBase

    ''' <summary>
    ''' <c>CYZFile</c> inherits from <c>File</c>. A SolraVik specific Zip file.
    ''' </summary>
    <Serializable>
    Public Class CYZFile
        Inherits File

        Private _measurementSettings As Measurement
        Private _measurementInfo As Data.MeasurementInfo
        Private _instrument As String

        Public ReadOnly Property MeasurementSettings As Measurement
            Get
                Return Me._measurementSettings
            End Get
        End Property

        Public ReadOnly Property MeasurementInfo As MeasurementInfo
            Get
                Return Me._measurementInfo
            End Get
        End Property

        Public ReadOnly Property Instrument As String
            Get
                Return _instrument
            End Get
        End Property

        Public Sub New(file As String, rootDir As String, lastWriteTime As Date, size As Integer)
            MyBase.New(file, rootDir, lastWriteTime, size)
            ' Init must run after MyBase.New because it reads _rootDir and _filePath; anything
            ' thrown by loadDatafile is not caught here.
            Init()
        End Sub

        Public Sub New(f As CYZFile)
            ' Size is exposed as a String, so CInt turns it back into the Integer the base
            ' constructor expects.
            MyBase.New(f.FilePath, f.RootDir, f.LastWriteTime, CInt(f.Size))
            _measurementInfo = f.MeasurementInfo
            _measurementSettings = f.MeasurementSettings
            _instrument = f.Instrument
        End Sub

        Public Sub Init()
            ' Root directory and relative path are joined by plain concatenation, so one of them
            ' must carry the separator between them.
            Dim f As Data.DataFile = DataFunctions.loadDatafile(Me._rootDir & Me._filePath)
            Me._measurementInfo = f.MeasurementInfo
            Me._measurementSettings = f.MeasurementSettings
            ' Instrument holds the serial number from the file's SolraVik settings.
            Me._instrument = f.SolraVikSetting.SerialNumber
        End Sub

    End Class

End Namespace
