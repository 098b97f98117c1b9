Namespace Calibration.SamplePump
    <Serializable()>
    Public Class DCSamplePump
        Private _volume1Round As Double
        Private _calibrationDate As DateTime
        Private _byteToSpeed(255) As Double ' in ml/s Key is byte 
        Private _TimeCalibrationPoints As DCSamplePumpHallMeasurements()
        Private _numberOfRounds As Integer = -1
        Private _isReallyCalibrated As Boolean
        Private _calibratedConstants As Double()
        Private _constante As Double

        ''' <summary>
        ''' Indicates if this pump has been calibrated (filled with calibration points).
        ''' When Set to true, a simple linear relationship between the speedbytes and the speed in ml/s will be established.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property IsReallyCalibrated As Boolean
            Get
                Return _isReallyCalibrated
            End Get
        End Property

        Public ReadOnly Property Volume1Round As Double
            Get
                Return _volume1Round
            End Get
        End Property

        Private Sub New()
        End Sub

        Public Sub New(Volume1Round As Double, d As DateTime, constant As Double)

            For i = 0 To _byteToSpeed.Length - 1
                _byteToSpeed(i) = (CDbl(i) * constant * 1000)
            Next
            _constante = constant

            _calibrationDate = d

            _isReallyCalibrated = False

            _TimeCalibrationPoints = Nothing

            _volume1Round = Volume1Round
        End Sub

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="numberofRounds">Doesn't seem very valuable. But ok.</param>
        ''' <param name="measuredVolume"></param>
        ''' <param name="d"></param>
        ''' <param name="calibrationPoints">Array with speedbytes and times of 1 round</param>
        ''' <remarks></remarks>
        Public Sub New(numberofRounds As Integer, measuredVolume As Double, d As DateTime, calibrationPoints As DCSamplePumpHallMeasurements())

            _numberOfRounds = numberofRounds

            _volume1Round = measuredVolume / numberofRounds

            _calibrationDate = d

            _TimeCalibrationPoints = calibrationPoints

            ReDim _calibratedConstants(_TimeCalibrationPoints.Length - 2)


            For i = 1 To _TimeCalibrationPoints.Length - 1
                Dim constant As Double = _volume1Round / _TimeCalibrationPoints(i).timeOneRound / (256 - _TimeCalibrationPoints(i).speedbyte)
                _calibratedConstants(i - 1) = constant
            Next

            _constante = getConstante()

            For i = 0 To _byteToSpeed.Length - 1
                _byteToSpeed(i) = (CDbl(i) * _constante * 1000)
            Next

            _isReallyCalibrated = True

        End Sub

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="numberofRounds">Doesn't seem very valuable. But ok.</param>
        ''' <param name="measuredVolume"></param>
        ''' <param name="d"></param>
        ''' <param name="calibrationPoints">Array with speedbytes and times of 1 round</param>
        ''' <param name="speeds">array with speeds for each byte in ml/s</param>
        ''' <remarks></remarks>
        Public Sub New(numberofRounds As Integer, measuredVolume As Double, d As DateTime, calibrationPoints As List(Of DCSamplePumpHallMeasurements), speeds As Double())

            _numberOfRounds = numberofRounds

            _volume1Round = measuredVolume / numberofRounds

            _calibrationDate = d

            _TimeCalibrationPoints = calibrationPoints.ToArray

            'For 0, it comes down to an infinite speed. This cannot be registered
            _byteToSpeed(0) = 0

            For i = 1 To _byteToSpeed.Length - 1
                _byteToSpeed(i) = speeds(256 - i)
            Next

            _isReallyCalibrated = True
        End Sub

        ReadOnly Property TimeCalibrationPoints As DCSamplePumpHallMeasurements()
            Get
                Return _TimeCalibrationPoints
            End Get
        End Property

        ''' <summary>
        ''' Gives back a calibration for each speed
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getTimeCalibration() As Double()()
            Dim result(_TimeCalibrationPoints.Length - 1)() As Double
            For i = 0 To _TimeCalibrationPoints.Length - 1
                ReDim result(i)(1)
                result(i) = {_TimeCalibrationPoints(i).speedbyte, _TimeCalibrationPoints(i).timeOneRound}
            Next
            Return result
        End Function

        Private Function getConstante() As Double
            Dim constante As Double = 0
            'Find mean
            For i = 0 To _calibratedConstants.Length - 1
                constante += _calibratedConstants(i)
            Next
            constante = constante / _calibratedConstants.Length
            Return constante
        End Function


        ''' <summary>
        ''' Returns the expected time it takes for the filament to pass one pump round.
        ''' </summary>
        ''' <param name="speed">The speedbyte</param>
        ''' <returns>The time in milliseconds.</returns>
        ''' <remarks></remarks>
        Public Function getExpectedRoundTime(speed As Byte) As Double
            Dim ms As Double = _volume1Round / getFlowSpeed(speed) * 1000
            If Double.IsNaN(ms) Or Double.IsInfinity(ms) Then
                ms = 5000
            End If
            Return ms
        End Function

        ReadOnly Property CalibrationDate As Date
            Get
                Return _calibrationDate
            End Get
        End Property

        ReadOnly Property Constante As Double
            Get
                Return _constante
            End Get
        End Property

        ''' <summary>
        ''' Returns the flow speed that corresponds with this byte.
        ''' </summary>
        ''' <param name="speed"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function getFlowSpeed(speed As Byte) As Double

            If speed = 0 Then
                Return 0
            Else
                Return _byteToSpeed(256 - CInt(speed))
            End If
        End Function

        Public Function getSpeedLinearity() As Double()
            Dim result(TimeCalibrationPoints.Length - 1) As Double

            For i = 0 To TimeCalibrationPoints.Length - 1
                'Flow the pump will give at the given speed in 1 round at the theoretical timing
                Dim roundvol As Double = getFlowSpeed(TimeCalibrationPoints(i).speedbyte) * (TimeCalibrationPoints(i).timeOneRound / 1000)
                'Now calculate the difference
                Dim difflinearity As Double = (roundvol - Me.Volume1Round) / Me.Volume1Round
                result(i) = difflinearity * 100
            Next ' for

            Return result
        End Function

    End Class

    <Serializable()>
    Public Structure DCSamplePumpHallMeasurements
        Public speedbyte As Byte
        Public timeOneRound As Double

        Public Sub New(speedByte As Byte, timeOneRound As Double)
            Me.speedbyte = speedByte
            Me.timeOneRound = timeOneRound
        End Sub
    End Structure
    Public Class NotEnoughCalibrationPoints
        Inherits Exception
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Represents a calibrationpoint
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Structure CalibrationPoint
        Public Time As Double
        Public VolumeLevel As Double
        Public Speed As Byte

        Public Sub New(Time As Double, VolumeLevel As Double, Speed As Byte)
            Me.Time = Time
            Me.VolumeLevel = VolumeLevel
            Me.Speed = Speed
        End Sub



    End Structure
End Namespace
