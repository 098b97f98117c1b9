''' <summary>
''' Passes every data writer call on to each writer in the given list, in list order, so all outputs
''' receive the same columns, rows and closing calls. The list passed in is kept rather than copied.
''' HeadersWritten reports only whether WriteHeaders was called on this object; it does not ask the
''' outputs.
''' </summary>
Public Class MultiWriter
  Implements IDataWriter

  Private _headersWritten As Boolean = False
  Private _outputs As List(Of IDataWriter)

  Public Sub New(outputs As List(Of IDataWriter))
    _outputs = outputs
  End Sub

  Public Sub AddColumn(columnName As String, Optional colType As DataWriterColumnType = DataWriterColumnType.NormalValue) Implements IDataWriter.AddColumn
    For Each o As IDataWriter In _outputs
      o.AddColumn(columnName, colType)
    Next
  End Sub

  Public Sub AddTimeValue(value As Date, format As String) Implements IDataWriter.AddTimeValue
    For Each o As IDataWriter In _outputs
      o.AddTimeValue(value, format)
    Next
  End Sub

  Public Sub AddValue(value As Single) Implements IDataWriter.AddValue
    For Each o As IDataWriter In _outputs
      o.AddValue(value)
    Next
  End Sub


  Public Sub AddValue(value As Double) Implements IDataWriter.AddValue
    For Each o As IDataWriter In _outputs
      o.AddValue(value)
    Next
  End Sub

  Public Sub AddValue(Of T)(value As T) Implements IDataWriter.AddValue
    For Each o As IDataWriter In _outputs
      o.AddValue(Of T)(value)
    Next
  End Sub

  Public Sub AddValues(Of T)(values() As T) Implements IDataWriter.AddValues
    ' Each element goes through this class's AddValue, so it reaches every output before the next
    ' element is sent.
    For Each v As T In values
      AddValue(v)
    Next
  End Sub

  Public Sub AddValues(values() As Single) Implements IDataWriter.AddValues
    For Each v As Single In values
      AddValue(v)
    Next
  End Sub

  Public Sub AddValues(values() As Double) Implements IDataWriter.AddValues
    For Each v As Double In values
      AddValue(v)
    Next
  End Sub

  Public Sub Close() Implements IDataWriter.Close
    For Each o As IDataWriter In _outputs
      o.Close()
    Next
  End Sub

  Public Sub WriteHeaders() Implements IDataWriter.WriteHeaders
    For Each o As IDataWriter In _outputs
      o.WriteHeaders()
    Next
    ' The flag is only set after every output has written its headers without throwing.
    _headersWritten = True
  End Sub

  Public Function HeadersWritten() As Boolean Implements IDataWriter.HeadersWritten
    Return _headersWritten
  End Function


  Public Sub WriteValues() Implements IDataWriter.WriteValues
    For Each o As IDataWriter In _outputs
      o.WriteValues()
    Next

  End Sub

End Class
