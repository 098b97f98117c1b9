Imports System.IO
Imports SolraVik.Dirs
Imports SolraVik.Cmd

''' <summary>
''' Class dedicated to determine if a reStartFlag is set, and to allow the client
''' to clear these when they are dealt with.
''' </summary>
Public Class ReStartFlags
    Shared _log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    Private Shared _WatchdogFlagActive As Boolean = False
    Private Shared _TurnOnTimerFlagActive As Boolean = False
    Private Shared _FatalRestartFlagActive As Boolean = False
    Private Shared _FatalRebootFlagActive As Boolean = False

#Region "Labels of the restart flags"
    'When a file with this name is present in the ...\Exe\Schedule folder, the WatchDog has
    'detected a restart of the software..
    Public Const WATCH_DOG_LABEL As String = "WatchDogRestart"

    'When a file with this name is present in the ...\Exe\Schedule folder, the CheckIfRunning timer was
    'turned on by an injection. This should reset the alarm, so the daemon can use the alarm
    'to fall asleep again...
    Public Const TURN_ON_TIMER_LABEL As String = "TurnOnTimerRestart"

    'When a file with this name is present in the ...\Exe\Schedule folder, the daemon has
    'restarted the software, due to a fatal error.
    Public Const FATAL_RESTART_LABEL As String = "FatalErrorRestart"

    'When a file with this name is present in the ...\Exe\Schedule folder, the daemon has
    'rebooted the system, due to a fatal error.
    Public Const FATAL_REBOOT_LABEL As String = "FatalErrorReboot"
#End Region


    'Prevents this class from being instantiated.
    Private Sub New()
    End Sub

    Public Shared Function IsWatchDogRestart() As Boolean
        Return IsRestartFlagSet(WATCH_DOG_LABEL)
    End Function

    Public Shared Function IsTurnOnTimerReStart() As Boolean
        Return IsRestartFlagSet(TURN_ON_TIMER_LABEL)
    End Function

    Public Shared Function IsFatalRestart() As Boolean
        Return IsRestartFlagSet(FATAL_RESTART_LABEL)
    End Function

    Public Shared Function IsFatalReboot() As Boolean
        Return IsRestartFlagSet(FATAL_REBOOT_LABEL)
    End Function


    Public Shared Sub SetWatchDogRestartFlag()
        SetRestartFlag(WATCH_DOG_LABEL)
        _WatchdogFlagActive = True
    End Sub

    Public Shared Sub ClearWatchDogRestartFlag(force As Boolean)
        If force OrElse _WatchdogFlagActive = False Then
            'The flag may be cleared by this process
            ClearRestartFlag(WATCH_DOG_LABEL)
            _WatchdogFlagActive = False
        End If
    End Sub

    Public Shared Sub SetTurnOnTimerRestartFlag()
        SetRestartFlag(TURN_ON_TIMER_LABEL)
        _TurnOnTimerFlagActive = True
    End Sub

    Public Shared Sub ClearTurnOnTimerRestartFlag(force As Boolean)
        If force OrElse _TurnOnTimerFlagActive = False Then
            'The flag may be cleared by this process
            ClearRestartFlag(TURN_ON_TIMER_LABEL)
            _TurnOnTimerFlagActive = False
        End If
    End Sub

    Public Shared Sub SetFatalRestartFlag()
        SetRestartFlag(FATAL_RESTART_LABEL)
        _FatalRestartFlagActive = True
    End Sub

    Public Shared Sub ClearFatalRestartFlag(force As Boolean)
        If force OrElse _FatalRestartFlagActive = False Then
            'The flag may be cleared by this process
            ClearRestartFlag(FATAL_RESTART_LABEL)
            _FatalRestartFlagActive = False
        End If
    End Sub

    Public Shared Sub SetFatalRebootFlag()
        SetRestartFlag(FATAL_REBOOT_LABEL)
        _FatalRebootFlagActive = True
    End Sub

    Public Shared Sub ClearFatalRebootFlag(force As Boolean)
        If force OrElse _FatalRebootFlagActive = False Then
            'The flag may be cleared by this process
            ClearRestartFlag(FATAL_REBOOT_LABEL)
            _FatalRebootFlagActive = False
        End If
    End Sub

    Public Shared Sub ClearAllRestartFlags(force As Boolean)
        ClearWatchDogRestartFlag(force)
        ClearTurnOnTimerRestartFlag(force)
        ClearFatalRestartFlag(force)
        ClearFatalRebootFlag(force)
    End Sub


    Private Shared Function FlagFilePath(label As String) As String
        Return Path.Combine(stdScheduleDirPath, label & ".txt")
    End Function

    Private Shared Function IsRestartFlagSet(label As String) As Boolean
        Return File.Exists(FlagFilePath(label))
    End Function

    Private Shared Sub SetRestartFlag(label As String)
        _log.DebugFormat("SetRestartFlag(label={0})", label)
        Dim fs As FileStream = File.Create(FlagFilePath(label))
        fs.Close()
    End Sub

    Private Shared Sub ClearRestartFlag(label As String)
        _log.DebugFormat("ClearRestartFlag(label={0})", label)
        Dim flagFile As String = FlagFilePath(label)
        If File.Exists(flagFile) Then
            File.Delete(flagFile)
        End If
    End Sub

End Class
