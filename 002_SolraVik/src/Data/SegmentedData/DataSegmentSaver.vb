Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading


Namespace Data.SegmentedData
''' <summary>
''' Queues pushed segments and writes them on a background thread, so the producer is not held up by
''' serialization and disk writes.
''' </summary>
Public Class DataSegmentSaver
    Inherits BaseDataSegmentSaver

    Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

	Const MAX_SEGMENT_WRITE_TIME As Integer = 30000 'millisecs
	Private ReadOnly _segmentQueue As ConcurrentQueue(Of ParticleDataSegment)
	''' <summary>
	''' Enqueue does not set this event, so new segments are picked up when the writer's one-second
	''' wait times out; only the flush sets it.
	''' </summary>
	Private ReadOnly _segmentAvailable As AutoResetEvent 'Event reset to signal new segment Available
	Private ReadOnly _writer As Thread

	Public Sub New(path As String)
		MyBase.New(path)
        _log.DebugFormat("New(path={0})", path)
		_segmentQueue = New ConcurrentQueue(Of ParticleDataSegment)()
		_segmentAvailable = New AutoResetEvent(False)
		_writer = New Thread(New ThreadStart(AddressOf Me.SegmentWriter))
		_writer.IsBackground = True
		_writer.Start()
	End Sub

	Protected Overrides Sub PushSegmentImplementation(segment As ParticleDataSegment)
        _log.DebugFormat("PushSegmentImplementation()")
		_segmentQueue.Enqueue(segment)
	End Sub

	Protected Overrides Sub FlushSegmentsToDiskImplementation()
        _log.DebugFormat("FlushSegmentsToDiskImplementation()")
		_segmentAvailable.Set() 'Wake up writer thread
		Dim ctr As Integer = _segmentQueue.Count
		' The flush waits for the writer in 30-second steps and keeps waiting while the queue
		' shrinks; a step with no progress aborts the writer and throws.
		While (Not _writer.Join(MAX_SEGMENT_WRITE_TIME))
			Dim ctr2 As Integer = _segmentQueue.Count
			If ctr2 = ctr Then 'Outstanding segments but no progress
				_writer.Abort()
				Throw New Exception("Could not flush segments to Disk!")
			End If
			ctr = ctr2
		End While
	End Sub

	Private Sub SegmentWriter()
		log4net.ThreadContext.Properties("Thread") = "SegmentWriter"
		_log.Debug("SegmentWriter - BEGIN")
		' The writer wakes on a signal or after one second and drains the queue. It leaves the
		' loop only when Finalizing is seen after a drain, so the queue is emptied once more after
		' the flush begins.
		While (Not [Finalizing])
			_segmentAvailable.WaitOne(1000)
			Dim seg As ParticleDataSegment = Nothing
			While (_segmentQueue.TryDequeue(seg))
				WriteSegment(seg)
			End While
		End While
        _log.Debug("SegmentWriter - END")
	End Sub
End Class
End Namespace
