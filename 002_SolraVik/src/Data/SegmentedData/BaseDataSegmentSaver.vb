Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Data.SegmentedData
''' <summary>
''' Writes a segmented data file. The data file info and particle segments are serialized one after
''' another into a temporary file, a header listing each piece's offset, length and type goes into
''' room reserved at the start, and the file is then renamed to its final name; subclasses decide
''' when pushed segments reach WriteSegment.
''' </summary>
Public MustInherit Class BaseDataSegmentSaver
	Implements IDisposable
	Implements IDataSegmentSink

	Private Shared _log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
	Private disposedValue As Boolean
	Const TMP_EXTENSION As String = ".tmp"

	Private ReadOnly _filename As String
	Private ReadOnly _tmpname As String
	Private ReadOnly _fs As FileStream
	Private ReadOnly _formatter As BinaryFormatter
	Private _finalizing As Boolean = False
	Private _header As SegmentedDataFileHeader
	''' <summary>
	''' Once set, pushes and info writes are ignored, and FinalizeDataFile deletes the temporary
	''' file instead of producing the final one.
	''' </summary>
	Protected _doNotStore As Boolean = False

	Protected MustOverride Sub PushSegmentImplementation(segment As ParticleDataSegment)
	Protected MustOverride Sub FlushSegmentsToDiskImplementation()

	Public Sub New(path As String)
		_log.DebugFormat("New(path={0})", path)
		' The target must not exist yet, because FinalizeDataFile ends with File.Move, which fails
		' if the destination file already exists.
		If File.Exists(path) Then
			Throw New Exception(String.Format("File '{0}' allready exists", path))
		End If
		_filename = path
		_tmpname = _filename & TMP_EXTENSION
		' If name.tmp is taken, name_1.tmp through name_5.tmp are tried in turn; a clash on
		' name_5.tmp throws.
		If File.Exists(_tmpname) Then
			Dim i As Integer = 1
			While File.Exists(_tmpname)
				If i > 5 Then Throw New Exception("Error creating unique temporary filename!")
				_tmpname = String.Format("{0}_{1}{2}", _filename, i, TMP_EXTENSION)
				i += 1
			End While
		End If

		' CreateNew fails if the temporary file appeared in the meantime, and FileShare.None keeps
		' other openers out while the file is written.
		_fs = New FileStream(_tmpname, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.None)
		' In the new empty file, the first serialized object starts at offset 65535, and the bytes
		' before it are later overwritten by the header.
		_fs.Seek(65535, SeekOrigin.Begin) 'Reserve some room for header
		_formatter = New BinaryFormatter()
		_finalizing = False
		_header = New SegmentedDataFileHeader()
	End Sub

	Public Sub PushSegment(segment As ParticleDataSegment) Implements IDataSegmentSink.PushSegment
		_log.DebugFormat("PushSegment()")
		If _doNotStore Then Return
		PushSegmentImplementation(segment)
	End Sub

	Public Sub FlushSegmentsToDisk() Implements IDataSegmentSink.FlushSegmentsToDisk
		_log.DebugFormat("FlushSegmentsToDisk()")
		' Finalizing is set before the subclass flush, so a writer loop that polls it can stop
		' once its queue is drained.
		_finalizing = True
		FlushSegmentsToDiskImplementation()
	End Sub

	Public Sub WriteDataFileInfo(df As DataFile) Implements IDataSegmentSink.WriteDataFileInfo
		_log.DebugFormat("WriteDataFileInfo, pos={0}", _fs.Position)
		If _doNotStore Then Return
		' The stream positions before and after serialization give the exact start offset and byte
		' length recorded in the header.
		Dim p0 = _fs.Position
		_formatter.Serialize(_fs, df)
		Dim p1 = _fs.Position
		_header.df_info = New SegmentInfo(p0, p1 - p0, DataSegmentType.DataFileInfo)
	End Sub

	Public Function FinalizeDataFile() As SegmentedDataFileHeader Implements IDataSegmentSink.FinalizeDataFile
		_log.DebugFormat("FinalizeDataFile, pos={0}", _fs.Position)
		If Me._doNotStore Then
			_fs.Dispose()
			File.Delete(_tmpname)
			Return Nothing
		End If
		Dim headerStream As New MemoryStream()
		_formatter.Serialize(headerStream, _header)
		' The header has to fit below offset 65535, where the first data object starts, or it
		' would overwrite data.
		If headerStream.Length > 65535 Then
			Throw New Exception("Header does not fit in the room reserved for it!")
		End If
		_fs.Seek(0, SeekOrigin.Begin)
		headerStream.WriteTo(_fs)
		_fs.Flush()
		_fs.Dispose()
		' The rename happens only after the header is written and the stream is closed, so the
		' final name appears only on a finished file.
		File.Move(_tmpname, _filename)
		Return _header
	End Function

	Protected Sub WriteSegment(segment As ParticleDataSegment)
		_log.DebugFormat("WriteSegment(type={0}, numParticles={1}), pos={2}", segment.SegmentType, segment.Particles.Count, _fs.Position)
		If _doNotStore Then Return
		Dim p0 = _fs.Position
		_formatter.Serialize(_fs, segment)
		Dim p1 = _fs.Position
		' Segments are listed in the header in the order they were written.
		_header.Segments.Add(New SegmentInfo(p0, p1 - p0, segment.SegmentType))
	End Sub

	Public ReadOnly Property FileName As String Implements IDataSegmentSink.FileName
		Get
			Return _filename
		End Get
	End Property

	Public ReadOnly Property Finalizing As Boolean Implements IDataSegmentSink.Finalizing
		Get
			Return _finalizing
		End Get
	End Property

	Public ReadOnly Property DoNotStore As Boolean
		Get
			Return _doNotStore
		End Get
	End Property

	Public Sub SetDoNotStore()
		Me._doNotStore = True
	End Sub

	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				_fs.Dispose()
			End If

		End If
		Me.disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
	End Sub
End Class
End Namespace
