' Keeps an ordered array of tasks together with the instrument settings, growing and shrinking the
' array by copying and pushing new settings down to each task. The schedule reports whether any
' task uses an external trigger. It also decides whether the instrument may shut down within a
' given number of seconds by checking each task in turn. The whole object, settings included, is
' written to disk with BinaryFormatter, so its fields and every task type it holds must stay
' serializable. ScheduleGPSSetting stores a reference position and range and, from a GPS fix,
' decides whether the current position lies beyond that range.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports SolraVik.Data.GPS

Namespace Scheduling

    ''' <summary>
    ''' Contains the schedule for the SolraVik
    ''' </summary>
    <Serializable()> Public Class Schedule

        ''' <summary>
        ''' Nothing until the first task is added; members that read it check for Nothing first,
        ''' except DeleteTask.
        ''' </summary>
        Private _tasks() As task
        Private _enableDailyStatusMail As Boolean
        Private _cytosettings As SolraVik.CytoSettings.SolraVikSetting

        Sub New(ByVal cytosettings As SolraVik.CytoSettings.SolraVikSetting)
            _cytosettings = cytosettings
        End Sub

        ''' <summary>
        ''' The stored settings are replaced even when there are no tasks; otherwise every task
        ''' receives the same settings object.
        ''' </summary>
        Public Sub ReloadCytoSettings(ByVal c As SolraVik.CytoSettings.SolraVikSetting)
            _cytosettings = c
            If _tasks IsNot Nothing Then
                For i As Integer = 0 To _tasks.Length - 1 Step 1
                    _tasks(i).ReloadCytoSettings(c)
                Next
            End If
        End Sub


        Public ReadOnly Property Cytosettings() As SolraVik.CytoSettings.SolraVikSetting
            Get
                Return _cytosettings
            End Get
        End Property

        ''' <summary>
        ''' Checks if the current schedule can be run with an External trigger enabled on the instrument.
        ''' </summary>
        Public ReadOnly Property hasExternalTriggerTask() As Boolean
            Get
                ' A schedule with no task array has no external trigger task; otherwise the first
                ' matching task ends the scan.
                If Object.Equals(Nothing, _tasks) Then
                    Return False
                End If
                For i As Integer = 0 To Tasks.Length - 1
                    If Tasks(i).IsExternalTriggerTask Then
                        Return True
                    End If
                Next i
                Return False
            End Get
        End Property


        Private Property EnableDailyStatusMail() As Boolean
            Get
                Return _enableDailyStatusMail
            End Get
            Set(ByVal value As Boolean)
                _enableDailyStatusMail = value
            End Set
        End Property

        ''' <summary>
        ''' ReDim Preserve with the old length as the new upper bound adds one slot, e.g. 3 tasks at
        ''' 0..2 become 0..3 and the new task goes to index 3.
        ''' </summary>
        Public Sub addTask(ByVal t As task)
            If Object.Equals(Nothing, _tasks) Then
                ReDim _tasks(0)
                _tasks(0) = t
            Else
                ReDim Preserve _tasks(_tasks.Length)
                _tasks(_tasks.Length - 1) = t

            End If
        End Sub

        ''' <summary>
        ''' Needs a non-Nothing task array, since Length is read before any check; an index past the
        ''' last task leaves the schedule unchanged.
        ''' </summary>
        Public Sub DeleteTask(ByVal index As Integer)
            If index <= _tasks.Length - 1 Then
                Try
                    ' The new array is one shorter and tasks after the index shift down by one,
                    ' e.g. deleting index 1 of 4 copies 0, then 2 and 3 into 1 and 2; deleting the
                    ' only task leaves an empty array.
                    Dim newar(_tasks.Length - 2) As task
                    For i As Integer = 0 To index - 1 Step 1
                        newar(i) = _tasks(i)
                    Next
                    For i As Integer = index + 1 To _tasks.Length - 1 Step 1
                        newar(i - 1) = _tasks(i)
                    Next
                    _tasks = newar
                Catch ex As OverflowException
                    If _tasks.Length < 2 Then
                        _tasks = Nothing
                    End If
                End Try
            End If
        End Sub
        ''' <summary>
        ''' All the tasks the SolraVik will perform.
        ''' </summary>
        Public Property Tasks() As task()
            Get
                Return _tasks
            End Get
            Set(ByVal Value As task())
                _tasks = Value
            End Set
        End Property

        ''' <summary>
        ''' Reports 0 for a schedule with no task array instead of failing on Nothing.
        ''' </summary>
        Public ReadOnly Property Length() As Integer
            Get
                If _tasks Is Nothing Then
                    Return (0)
                End If
                Return _tasks.Length
            End Get
        End Property

        ''' <summary>
        ''' A Nothing filename writes nothing; an existing file is deleted first.
        ''' </summary>
        Public Sub SaveToFile(ByVal filename As String)
            If Not Object.Equals(Nothing, filename) Then
                Dim binary As BinaryFormatter = New BinaryFormatter()
                If My.Computer.FileSystem.FileExists(filename) Then
                    My.Computer.FileSystem.DeleteFile(filename)
                Else
                    ' Creating and then removing a directory at the path leaves any missing parent
                    ' directories in place for the file; failures here are ignored.
                    Try
                        My.Computer.FileSystem.CreateDirectory(filename)
                        My.Computer.FileSystem.DeleteDirectory(filename, FileIO.DeleteDirectoryOption.ThrowIfDirectoryNonEmpty)
                    Catch ex As Exception
                    End Try
                End If
                Using fs As FileStream = New FileStream(filename, FileMode.Create)
                    binary.Serialize(fs, Me)
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Returns True only if no pending task would need the instrument within shutdownDelay
        ''' seconds; an empty schedule may always shut down.
        ''' </summary>
        Public Function instrumentCanShutdown(ByVal shutdownDelay As Integer) As Boolean
            If _tasks Is Nothing Then
                Return True
            End If
            For i As Integer = 0 To _tasks.Length - 1 Step 1
                ' DateDiff counts seconds from now to the start, e.g. a start 120 s away with a
                ' delay of 300 gives 120 < 300, so no shutdown; a start already passed gives a
                ' negative value and also blocks while the task is not done.
                If _tasks(i).IsSpecificTimeMeasurement AndAlso Not _tasks(i).Done AndAlso DateDiff(DateInterval.Second, Now, _tasks(i).Start) < shutdownDelay Then
                    Return (False)
                ElseIf _tasks(i).IsIntervalMeasurement And Not _tasks(i).IsShutdownTask Then
                    Dim t As SolraVik.Scheduling.IntervalTask = TryCast(_tasks(i), SolraVik.Scheduling.IntervalTask)
                    If t IsNot Nothing Then
                        If t.InstrumentCanShutDown(shutdownDelay) Then
                            Continue For
                        Else
                            Return False
                        End If
                    End If
                    Dim t2 As SolraVik.Scheduling.SheathCleaningTask = TryCast(_tasks(i), SolraVik.Scheduling.SheathCleaningTask)
                    If t2 IsNot Nothing Then
                        If t2.InstrumentCanShutDown(shutdownDelay) Then
                            Continue For
                        Else
                            Return False
                        End If
                    End If
                    ' An interval task that is neither IntervalTask nor SheathCleaningTask stops
                    ' the check with an exception, so each new interval task type needs its own
                    ' branch above.
                    Throw New Exception("Unsupported task type in schedule!")
                End If
            Next
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Contains a container for the GPS settings in the schedule.
    ''' </summary>
    <Serializable()> Public Class ScheduleGPSSetting

        Private _latitude As Double
        Private _longitude As Double
        Private _Range As Double

        Sub New(ByVal lat As Double, ByVal lon As Double, ByVal range As Double)
            _latitude = lat
            _longitude = lon
            _Range = range
        End Sub

        ''' <summary>
        ''' Only a GPGGA fix counts, and the distance from the stored position must be strictly
        ''' greater than Range; any other fix returns False.
        ''' </summary>
        Public Function allowedToRun(ByVal currentposition As Data.GPS.GPSCoordinate) As Boolean
            If currentposition.isGPGGA Then
                Return (Data.GPS.GPSCoordinate.CalDistance(Me.latitude, Me.longitude, currentposition.Latitude, currentposition.Longitude) > Me._Range)
            End If
            Return (False)
        End Function

        Public Property latitude() As Double
            Get
                Return _latitude
            End Get
            Set(ByVal Value As Double)
                _latitude = Value
            End Set
        End Property

        Public Property longitude() As Double
            Get
                Return _longitude
            End Get
            Set(ByVal Value As Double)
                _longitude = Value
            End Set
        End Property

        Public Property Range() As Double
            Get
                Return _Range
            End Get
            Set(ByVal Value As Double)
                _Range = Value
            End Set
        End Property


    End Class

End Namespace
