' Buffers rows of numeric values in memory and writes them as a MATLAB level 5 file when the
' writer is disposed or closed. Calls run as AddColumn for each column, WriteHeaders, then
' AddValue calls and WriteValues for each row, and finally Close. The file holds a cell named
' ColumnHeaders and, if any row was added, a single-precision matrix named ListmodeData.
Imports SolraVik.Data
Imports System.IO
Imports csmatio.io
Imports csmatio.types

''' <summary>
''' Class for storing data in the matlab level 5 format
''' 
''' Long term storage is cached in memory, and written to disk when the writer is disposed.
''' </summary>
Public Class MAT_Writer
  Implements IDisposable
  Implements IDataWriter

  ''' <summary>
  ''' Set to Nothing after writing, so a second Dispose or Close does nothing.
  ''' </summary>
  Public filename As String
  Public headerList As New List(Of String)
  ''' <summary>
  ''' Each stored row is its own array, because WriteValues allocates a fresh buffer after adding
  ''' the current one.
  ''' </summary>
  Public particleValuesList As New List(Of Single())
  Public particleValues As Single() = Nothing
  ''' <summary>
  ''' Stays -1 until WriteHeaders, and AddValue must not be called before then.
  ''' </summary>
  Public valueCount As Integer = -1

  Public Sub Dispose() Implements IDisposable.Dispose
    'Make a cell with column headers
    If filename IsNot Nothing Then
      ' The cell has one row per column name and a single column.
      Dim columnCell As New MLCell("ColumnHeaders", New Integer() {headerList.Count, 1})
      For id As Integer = 0 To headerList.Count - 1
        ' Each MLChar uses the header text both as its name and as its content.
        columnCell(id, 0) = New MLChar(headerList(id), headerList(id))
      Next

      'Make an array with data
      Dim pValues(particleValuesList.Count - 1)() As Single
      ' Copies the buffered rows into a jagged array for the matrix constructor.
      For id As Integer = 0 To particleValuesList.Count - 1
        pValues(id) = particleValuesList(id)
      Next
      ' With no rows, no ListmodeData variable is written, and the file holds only the headers.
      Dim dataArray As MLSingle = If(pValues.Count > 0, New MLSingle("ListmodeData", pValues), Nothing)

      'Start generating data. this time storing data too!
      Dim mdata As New List(Of MLArray)
      mdata.Add(columnCell)
      If dataArray IsNot Nothing Then
        mdata.Add(dataArray)
      End If

      'Finally: write it out
      Using binReader As New BinaryWriter(File.Open(filename, FileMode.Create))
        ' Creating the MatFileWriter performs the write; the Using block then closes the stream.
        Dim write As New MatFileWriter(binReader, mdata, True)
      End Using
      filename = Nothing
    End If
  End Sub

  Public Sub AddColumn(columnName As String, Optional colType As DataWriterColumnType = DataWriterColumnType.NormalValue) Implements IDataWriter.AddColumn
    headerList.Add(columnName)
  End Sub

  Public Sub WriteHeaders() Implements IDataWriter.WriteHeaders
    ' Slots a row does not fill stay at zero, since ReDim clears the new array.
    ReDim particleValues(headerList.Count - 1)
    valueCount = 0
  End Sub

  Public Function HeadersWritten() As Boolean Implements IDataWriter.HeadersWritten
    Return particleValues IsNot Nothing
  End Function

  Public Overloads Sub AddValue(value As Double) Implements IDataWriter.AddValue
    particleValues(valueCount) = CSng(value)
    valueCount += 1
  End Sub

  Public Overloads Sub AddValue(value As Single) Implements IDataWriter.AddValue
    particleValues(valueCount) = value
    valueCount += 1
  End Sub

  Public Overloads Sub AddValue(Of T)(value As T) Implements IDataWriter.AddValue
    ' Convert.ToSingle throws for values it cannot convert, such as a non-numeric string.
    particleValues(valueCount) = Convert.ToSingle(value)
    valueCount += 1
  End Sub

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

  Public Sub AddTimeValue(value As Date, format As String) Implements IDataWriter.AddTimeValue
    ' The format argument is ignored and the time is stored as an OLE Automation date, in days.
    ' Near day 45000, Single steps are 2^-8 day, about 5.6 minutes.
    particleValues(valueCount) = CSng(value.ToOADate())
    valueCount += 1
  End Sub

  Public Sub WriteValues() Implements IDataWriter.WriteValues
    ' The current buffer is stored as is and then replaced, so later AddValue calls cannot alter
    ' stored rows.
    particleValuesList.Add(particleValues)
    ReDim particleValues(headerList.Count - 1)
    valueCount = 0
  End Sub

  Public Sub New(filename As String)
    Me.filename = filename
  End Sub

  Public Sub Close() Implements IDataWriter.Close
    Me.Dispose()
  End Sub
End Class
