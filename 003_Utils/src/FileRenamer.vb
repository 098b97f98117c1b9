Imports System.IO

''' <summary>
''' Writes a file through a temporary file beside it. Done renames the temporary file over the
''' target, so the target is either the old or the whole new file. Disposed without Done, the
''' target stays untouched and the temporary file is deleted.
''' </summary>
Public NotInheritable Class FileRenamer
	Implements IDisposable

	Private ReadOnly _path As String
	Private ReadOnly _tmpPath As String
	Private _done As Boolean

	Public ReadOnly Property Stream As Stream

	Public Sub New(ByVal path As String)
		_path = path
		_tmpPath = path & ".tmp"
		Stream = New FileStream(_tmpPath, FileMode.Create, FileAccess.Write)
	End Sub

	Public Sub Done()
		Stream.Close()
		If File.Exists(_path) Then
			File.Replace(_tmpPath, _path, Nothing)
		Else
			File.Move(_tmpPath, _path)
		End If
		_done = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Stream.Dispose()
		If Not _done Then File.Delete(_tmpPath)
	End Sub

End Class
