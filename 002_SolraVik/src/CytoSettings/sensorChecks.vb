' Evaluates a measurement data file against the instrument's sensor limits and returns a combined
' verdict. sensordataOkay runs a fixed series of checks in order. Each check that runs appends its
' name to performedChecks and one CheckResultEnum to checkResults. For warnings and faults it also
' adds a keyed message and a line of overall message text. The result's isOkay then reduces those
' entries to the most severe one. SamplePumpCalibrationOK is a separate check that returns warning
' text instead of a result object.
Imports SolraVik.Data

Namespace CytoSettings
Public Class sensorChecks
    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Public Class sensorCheckResult
        Private Shadows _isOkay As CheckResultEnum
        Private _message As String
        Private _performedChecks As List(Of String)
        ''' <summary>
        ''' Ordered by performedChecks these are the results of the check. 
        ''' </summary>
        ''' <remarks></remarks>
        Private _checkResults As List(Of CheckResultEnum)
        ''' <summary>
        ''' Works out the overall verdict by sorting a copy of checkResults and taking the last
        ''' element; because OK=0, WARNING=1 and FAULT=2, that is the worst result. For example OK,
        ''' WARNING, OK sorts to OK, OK, WARNING and gives WARNING. The list must hold at least one
        ''' entry, since an empty array makes the index -1.
        ''' </summary>
        Public Overloads ReadOnly Property isOkay As CheckResultEnum
            Get
                Dim set_ As CheckResultEnum() = checkResults.ToArray()
                Array.Sort(set_) 'Sort isok, warning and error in that order.
                Return set_(set_.Length - 1)
            End Get
        End Property
        Public Shadows Property message As String
            Get
                Return _message
            End Get
            Set(ByVal value As String)
                _message = value
            End Set
        End Property
        ''' <summary>
        ''' Holds messages only for checks that recorded one; checks that passed have no key here.
        ''' </summary>
        Private _messageDic As New Dictionary(Of String, String) 'Check message by the name of the check.
        Sub New()
            _performedChecks = New List(Of String)
            _checkResults = New List(Of CheckResultEnum)
        End Sub
        Public Property performedChecks As List(Of String)
            Get
                Return Me._performedChecks
            End Get
            Set(value As List(Of String))
                Me._performedChecks = value
            End Set
        End Property
        Public Property checkResults As List(Of CheckResultEnum)
            Get
                Return _checkResults
            End Get
            Set(value As List(Of CheckResultEnum))
                _checkResults = value
            End Set
        End Property
        ''' <summary>
        ''' Can be called with a check that returned FALSE or WARNING. (In this case it can also return nothing/empty string
        ''' </summary>
        ''' <param name="checkName"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public ReadOnly Property errorMessage(ByVal checkName As String) As String
            Get
                ' Uses the dictionary indexer, so asking for a check that added no message, such
                ' as one that passed, throws KeyNotFoundException rather than returning Nothing.
                Return _messageDic(checkName)
            End Get
        End Property
        ''' <summary>
        ''' Each check name can be added once; Dictionary.Add throws ArgumentException on a repeated
        ''' name, so a check may report at most one message.
        ''' </summary>
        Sub addErrorMessageToCheck(ByRef check As String, ByRef errorMessage As String)
            _messageDic.Add(check, errorMessage)
        End Sub
        ''' <summary>
        ''' Unlike the parameterless constructor, this path leaves performedChecks and checkResults
        ''' as Nothing, so callers must assign both lists before adding checks or reading isOkay.
        ''' </summary>
        Sub New(isOkay As Boolean)
            Call Me.New(isOkay, Nothing)
        End Sub
        Sub New(isOkay As Boolean, message As String)
            _isOkay = isOkay
            _message = message
        End Sub
    End Class
    
    ''' <summary>
    ''' The numeric order matters: isOkay relies on sorting these values so that the most severe
    ''' ends last.
    ''' </summary>
    Public Enum CheckResultEnum
        OK = 0
        WARNING = 1
        FAULT = 2
    End Enum

    ''' <summary>
    ''' Runs the checks in a fixed order, each deciding between OK, WARNING and FAULT. Limits come
    ''' from the cytoSettings argument, while the background image is read from the settings stored
    ''' in the data file. The returned message joins every problem text, one per line.
    ''' </summary>
    Public Shared Function sensordataOkay(ByVal df As DataFileWrapper, byVal cytoSettings as SolraVikSetting) As sensorCheckResult
        Dim msg As String = ""
        Dim result As New sensorCheckResult
        result.performedChecks.Add("Concentration")
        
        ' An Err health status is a fault and Warning a warning; any other status counts as OK.
        If df.ConcentrationHealthStatus = DataFileWrapper.ConcentrationHealthStatusEnum.Err Then
            Dim errorMessage As String = "No concentration information available for this file."
            msg &= errorMessage & vbNewLine
            result.addErrorMessageToCheck("Concentration", errorMessage)
            result.checkResults.Add(CheckResultEnum.FAULT)
        ElseIf df.ConcentrationHealthStatus = DataFileWrapper.ConcentrationHealthStatusEnum.Warning Then
            Dim errorMessage As String = "Significant concentration mismatch found between pre concentration and measurement concentration."
            msg &= errorMessage & vbNewLine
            result.addErrorMessageToCheck("Concentration", errorMessage)
            result.checkResults.Add(CheckResultEnum.WARNING)
        Else
            'No problems found.
            result.checkResults.Add(CheckResultEnum.OK)
        End If

        ' Any exception inside this block is swallowed, and because the name and result are added
        ' only after the loop, the check then leaves no entry in either list.
        Try
            Dim detectorNoiseTooHigh As Boolean = False
            Dim highestDetectorNoise As Double = 0
            ' Only values above the limit are tracked, so highestDetectorNoise ends as the largest
            ' offending background. With a limit of 10 and backgrounds 5, 12 and 15, the check
            ' faults and reports 15 mV.
            For Each bgLevel As Double In df.MeasurementInfo.DetectorBackgroundLevel.DetectorBackgrounds
                If bgLevel > cytoSettings.SensorLimits.DetectorNoiseLevel.maxValue Then
                    detectorNoiseTooHigh = True
                    If bgLevel > highestDetectorNoise Then highestDetectorNoise = bgLevel
                End If
            Next
            result.performedChecks.Add("Detector backgrounds")
            If detectorNoiseTooHigh Then
                msg &= String.Format("One or more of the detectorbackgrounds is unusually high: {0:F} mV.", highestDetectorNoise) & vbNewLine
                result.addErrorMessageToCheck("Detector backgrounds", String.Format("One or more of the detectorbackgrounds is unusually high: {0:F} mV.", highestDetectorNoise))
                result.checkResults.Add(CheckResultEnum.FAULT)
            Else
                result.checkResults.Add(CheckResultEnum.OK)
            End If
        Catch ex As Exception

        End Try

        Try
            ' When the intPressure logs are absent, the PIC pressure logs are compared instead; in
            ' either branch a mean above the absolute or the differential limit alone is enough
            ' for a fault.
            If Equals(df.MeasurementInfo.sensorLogs.intPressure_absolute, Nothing) Then
                If df.MeasurementInfo.sensorLogs.PICintPressure_absolute.getMean() > cytoSettings.SensorLimits.PressureAbs.maxValue _
                OrElse df.MeasurementInfo.sensorLogs.PICintPressure_differential.getMean > cytoSettings.SensorLimits.PressureDiff.maxValue Then
                    msg &= String.Format("A" & "n unusually high mean pressure was detected during this measurement: {0:F} mBar absolute, {1:F} mBar differential.", df.MeasurementInfo.sensorLogs.PICintPressure_absolute.getMean(), df.MeasurementInfo.sensorLogs.PICintPressure_differential.getMean()) & vbNewLine
                    result.addErrorMessageToCheck("Fluid Pressure", String.Format("A" & "n unusually high mean pressure was detected during this measurement: {0:F} mBar absolute, {1:F} mBar differential.", df.MeasurementInfo.sensorLogs.PICintPressure_absolute.getMean(), df.MeasurementInfo.sensorLogs.PICintPressure_differential.getMean()))
                    result.checkResults.Add(CheckResultEnum.FAULT)
                Else
                    result.checkResults.Add(CheckResultEnum.OK)
                End If
            Else
                If df.MeasurementInfo.sensorLogs.intPressure_absolute.getMean() > cytoSettings.SensorLimits.PressureAbs.maxValue _
                OrElse df.MeasurementInfo.sensorLogs.intPressure_differential.getMean > cytoSettings.SensorLimits.PressureDiff.maxValue Then
                    msg &= String.Format("A" & "n unusually high mean pressure was detected during this measurement: {0:F} mBar absolute, {1:F} mBar differential.", df.MeasurementInfo.sensorLogs.intPressure_absolute.getMean(), df.MeasurementInfo.sensorLogs.intPressure_differential.getMean()) & vbNewLine
                    result.addErrorMessageToCheck("Fluid Pressure", String.Format("A" & "n unusually high mean pressure was detected during this measurement: {0:F} mBar absolute, {1:F} mBar differential.", df.MeasurementInfo.sensorLogs.intPressure_absolute.getMean(), df.MeasurementInfo.sensorLogs.intPressure_differential.getMean()))

                    result.checkResults.Add(CheckResultEnum.FAULT)
                Else
                    result.checkResults.Add(CheckResultEnum.OK)
                End If
            End If
            ' Added after the result, so an exception swallowed during the comparison drops this
            ' check from both lists.
            result.performedChecks.Add("Fluid Pressure")
        Catch ex As Exception

        End Try

        Try
            ' When either temperature log is missing, the check is skipped without adding a name
            ' or result.
            If df.MeasurementInfo.sensorLogs.SheathTemp IsNot Nothing _
                AndAlso df.MeasurementInfo.sensorLogs.internalTemperature IsNot Nothing Then
                If df.MeasurementInfo.sensorLogs.SheathTemp.getMean() > cytoSettings.SensorLimits.SheathTemp.maxValue _
                OrElse df.MeasurementInfo.sensorLogs.internalTemperature.getMean() > cytoSettings.SensorLimits.SystemTemp.maxValue Then
                    msg &= String.Format("A" & "n unusually high mean temperature was detected during this measurement: {0:F} deg C sheath, {1:F} deg C system.", df.MeasurementInfo.sensorLogs.SheathTemp.getMean(), df.MeasurementInfo.sensorLogs.internalTemperature.getMean()) & vbNewLine
                    result.addErrorMessageToCheck("Temperature", String.Format("A" & "n unusually high mean temperature was detected during this measurement: {0:F} deg C sheath, {1:F} deg C system.", df.MeasurementInfo.sensorLogs.SheathTemp.getMean(), df.MeasurementInfo.sensorLogs.internalTemperature.getMean()))
                    result.checkResults.Add(CheckResultEnum.FAULT)
                Else
                    result.checkResults.Add(CheckResultEnum.OK)
                End If
                result.performedChecks.Add("Temperature")
            End If
        Catch ex As Exception

        End Try

        ' Runs only for measurements with IIFCheck set; a missing background image is a warning,
        ' not a fault.
        If df.MeasurementSettings.IIFCheck Then
            result.performedChecks.Add("Background image")
            If df.CytoSettings.iif.Background Is Nothing Then
                Dim errorMessage As String = "No background subtraction image was saved to this datafile"
                msg &= errorMessage & vbNewLine
                result.addErrorMessageToCheck("Background image", errorMessage)
                result.checkResults.Add(CheckResultEnum.WARNING)
            Else
                result.checkResults.Add(CheckResultEnum.OK)
            End If
        End If

        result.performedChecks.Add("No user control override")
        ' A user override during the measurement is always treated as a fault.
        If df.MeasurementInfo.RealtimeTuningWarning Then
            Dim errorMessage As String = "Instrument control override was enabled during the measurement by the user. Data is possibly corrupted."
            msg &= errorMessage & vbNewLine
            result.addErrorMessageToCheck("No user control override", errorMessage)
            result.checkResults.Add(CheckResultEnum.FAULT)
        Else
            result.checkResults.Add(CheckResultEnum.OK)
        End If

        ' Present only when filtering was done, and then always as a warning with a fixed message;
        ' it adds nothing to the combined message text.
        If df.AlterelFiltered Then
            result.performedChecks.Add("Alterel Spike Filtering")
            result.addErrorMessageToCheck("Alterel Spike Filtering", "Alterel Spike Filtering was performed on the file.")
            result.checkResults.Add(CheckResultEnum.WARNING)
        End If

        result.message = msg
        Return result
    End Function

    ''' <summary>
    ''' Returns an empty string when the calibration is recent enough and the warning text
    ''' otherwise, so callers test for an empty result. Instruments with both a DC sample pump and a
    ''' PIC use the DC pump's calibration date. All others use samplePumpCalibration, where a
    ''' missing calibration also gives the warning.
    ''' </summary>
    Public Shared Function SamplePumpCalibrationOK(ByVal Measurement As SolraVik.MeasurementSettings.Measurement) As String
        Dim sensorResults As String = ""
        Dim samplepumpWarning As String = "The sample pump has not been calibrated for at least a year."
        If Measurement.CytoSettings.hasDCSamplePump AndAlso Measurement.CytoSettings.hasaPIC Then
            ' DateDiff counts day boundaries up to now: a calibration 400 days old gives 400 > 365
            ' and the warning, while one exactly 365 days old does not.
            If DateDiff(DateInterval.Day, Measurement.CytoSettings.DCSamplePump.CalibrationDate, Now()) > 365 Then sensorResults = samplepumpWarning
        Else
            If Equals(Nothing, Measurement.CytoSettings.samplePumpCalibration) Then
                sensorResults = samplepumpWarning
            ElseIf DateDiff(DateInterval.Day, Measurement.CytoSettings.samplePumpCalibration.CalbrationDate, Now()) > 365 Then
                sensorResults = samplepumpWarning
            End If
        End If
        Return sensorResults
    End Function
End Class
End Namespace
