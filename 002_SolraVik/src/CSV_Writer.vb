' Writes rows of values as delimited text lines, with a chosen value separator and a chosen
' decimal separator for numbers. Columns are registered with AddColumn. WriteHeaders sizes the row
' buffer and writes the header line. Each row is then filled by AddValue calls and written by
' WriteValues, and Close or Dispose closes the stream. The values array and valueCount hold the
' current row: AddValue fills slots in order, and GetValues rewinds valueCount so the next row
' starts at slot zero.
Imports System.Globalization
Imports SolraVik.Data

''' <summary>
''' DataWriter class for particle data to csv
''' </summary>
Public Class CSV_Writer
  Implements System.IDisposable
  Implements IDataWriter

  Private ReadOnly _decimalSeparator As String
  Private ReadOnly _valueSeparator As String
  Private ReadOnly _appendToFile As Boolean = False
  Private headerList As New Generic.List(Of String)
  Private values As String() = Nothing
  Private valueCount As Integer = -1
  Private writer As System.IO.TextWriter = Nothing
  Private numberFormatInfo As New NumberFormatInfo()

  Public Sub New(filename As String, valueSeperator As String, decimalSeperator As String, append As Boolean)
    ' Appending happens only when it was requested and the file already exists; in that case
    ' WriteHeaders leaves out the header line.
    Me._appendToFile = append AndAlso System.IO.File.Exists(filename)
    Me._decimalSeparator = decimalSeperator
    Me._valueSeparator = valueSeperator

    ' Init runs before the StreamWriter is created, so a missing separator throws before the file
    ' is created or truncated.
    Init()
    writer = New System.IO.StreamWriter(filename, Me._appendToFile)
  End Sub

#If True Then
#Region "I_DataWriting Implementation"
  Public Sub Dispose() Implements IDisposable.Dispose
    If writer IsNot Nothing Then
      writer.Dispose()
      writer = Nothing
    End If
  End Sub

  Public Sub AddColumn(columnName As String, Optional colType As DataWriterColumnType = DataWriterColumnType.NormalValue) Implements IDataWriter.AddColumn
    headerList.Add(columnName)
  End Sub

  Public Sub WriteHeaders() Implements IDataWriter.WriteHeaders
    ' WriteHeaders must come before any AddValue, because the row buffer is only allocated here.
    AllocateValues(headerList.Count)

    If Not _appendToFile Then
      writer.WriteLine(GetHeaders())
    End If
  End Sub

  Public Function HeadersWritten() As Boolean Implements IDataWriter.HeadersWritten
    Return values IsNot Nothing
  End Function

  Public Overloads Sub AddValue(value As Single) Implements IDataWriter.AddValue
    ' G4 keeps four significant digits and uses the configured decimal separator: with "," 3.14159
    ' becomes "3,142" and 12345.6 becomes "1,235E+04".
    values(valueCount) = String.Format(numberFormatInfo, "{0:G4}", value)
    valueCount += 1
  End Sub

  Public Overloads Sub AddValue(value As Double) Implements IDataWriter.AddValue
    values(valueCount) = String.Format(numberFormatInfo, "{0:G4}", value)
    valueCount += 1
  End Sub

  Public Sub AddTimeValue(value As DateTime, format As String) Implements IDataWriter.AddTimeValue
    AddValue(Of String)(value.ToString(format))
  End Sub

  Public Overloads Sub AddValue(Of T)(value As T) Implements IDataWriter.AddValue
    values(valueCount) = value.ToString()
    valueCount += 1
  End Sub

  Public Sub WriteValues() Implements IDataWriter.WriteValues
    ' A row is written only when it holds exactly one value per column.
    If valueCount <> headerList.Count Then
      Throw New Exception("CSV_Exporter:WriteValues number of headers does not match number of values.")
    End If
    writer.WriteLine(GetValues())
  End Sub
#End Region
#End If

  Public Sub Init()
    ' In Visual Basic a Nothing string compares equal to "", so both unset and empty separators
    ' throw.
    If _decimalSeparator = "" Or _valueSeparator = "" Then
      Throw New Exception("CSV_Exporter: decimal or value separator not set.")
    End If
    numberFormatInfo.NumberDecimalSeparator = _decimalSeparator
    valueCount = 0
  End Sub

  Public Sub AllocateValues(numberOfValues As Integer)
    ReDim values(numberOfValues - 1)
    valueCount = 0
  End Sub

  Private Function GetHeaders() As String
    ' Headers "A" and "B" with separator ";" give the line "A;B".
    Return String.Join(_valueSeparator, headerList.ToArray())
  End Function

  Public Sub AddValues(Of T)(values As T()) Implements IDataWriter.AddValues
    For Each v As T In values
      AddValue(v)
    Next
  End Sub

  Public Sub AddValues(values As Single()) Implements IDataWriter.AddValues
    For Each v As Single In values
      AddValue(v)
    Next
  End Sub

  Public Sub AddValues(values As Double()) Implements IDataWriter.AddValues
    For Each v As Double In values
      AddValue(v)
    Next
  End Sub

  ''' <summary>
  ''' Retrieve the currently loaded values as a CSV line
  ''' </summary>
  ''' <returns>line of CSV</returns>
  Public Function GetValues() As String
    ' Rewinding here lets the next row overwrite the buffer from slot zero.
    valueCount = 0
    Return String.Join(_valueSeparator, values)
  End Function

  Public Sub Close() Implements IDataWriter.Close
    Me.Dispose()
  End Sub
End Class
