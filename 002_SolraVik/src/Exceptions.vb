''' <summary>
''' Defines the application's own exception types, each a plain Exception subclass with a fixed
''' default message, so callers can catch a specific failure by type. The channel exception can also
''' take a replacement message, while the IIF-parameter exception keeps its fixed sentence and
''' appends caller text on a new line.
''' </summary>
Public Class TriggerChannelDetectionFailedException
    Inherits Exception

    Public Sub New()
        MyBase.New("Detection of triggerchannel failed.")
    End Sub
End Class

Public Class SolraVikDoesNotSupportThisOptionException
    Inherits Exception
    Public Sub New()
        MyBase.New("This SolraVik does not support this feature.")
    End Sub
End Class

Public Class SolraVikDoesNotHaveThisChannelException
    Inherits Exception
    Public Sub New()
        MyBase.New("This SolraVik does not have this channel")
    End Sub
    ''' <summary>
    ''' Replaces the default text entirely rather than appending to it.
    ''' </summary>
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class ConcentrationMisMatchException
    Inherits Exception
    Public Sub New()
        MyBase.New("Pre measured concentration count differs more then 30% from normal concentration count. Use IgnoreConcentrationProblemAndUse to make a choice")
    End Sub
End Class

Public Class MeasurementNotFoundException
    Inherits Exception
    Public Sub New()
        MyBase.New("The measurement was not found.")
    End Sub
End Class

Public Class InvalidIIFParametersException
    Inherits Exception
    Public Sub New()
        ' Delegates to the message-taking constructor so both forms share the same fixed first
        ' line.
        Me.New("")
    End Sub

    Public Sub New(extraMessage As String)
        MyBase.New("The settings for this IIF target are not valid." & vbNewLine & extraMessage)
    End Sub
End Class
