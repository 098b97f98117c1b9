Imports System.Reflection

Namespace Data.SegmentedData
''' <summary>
''' Serializes each pushed segment at once on the caller's thread, so segments enter the file in
''' push order before PushSegment returns, and flushing has nothing left to do.
''' </summary>
Public Class SynchDataSegmentSaver
    Inherits BaseDataSegmentSaver

    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    Public Sub New(path As String)
        MyBase.New(path)
        _log.DebugFormat("New(path={0})", path)
    End Sub

    Protected Overrides Sub PushSegmentImplementation(segment As ParticleDataSegment)
        _log.DebugFormat("PushSegmentImplementation()")
        WriteSegment(segment)
    End Sub

    Protected Overrides Sub FlushSegmentsToDiskImplementation()
        _log.DebugFormat("FlushSegmentsToDiskImplementation()")
        ' Nothing to do
        ' All done synchronous
    End Sub
End Class
End Namespace
