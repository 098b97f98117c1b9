Imports SolraVik.Data
Imports System.IO
Imports System.Globalization

''' <summary>
''' Class for storing data in the fcs format, to be compatible with many flow cytometry programs.
''' 
''' Long term storage is cached in memory, and written to disk when the writer is disposed.
''' </summary>
''' <remarks>
''' Currently writes FCS version 3.1
''' </remarks>
Public Class FCS_Writer
  Implements IDataWriter
  Implements IDisposable

  Private filename As String
  Private headerList As New List(Of String)
  Private particleValuesList As New List(Of Single())
  Private particleValues As Single() = Nothing
  Private valueCount As Integer = -1
  Private datafile As Data.DataFileWrapper
  Private fileNameOld As String
  Private timeIndex As Integer = -1

  Public Sub New(fileNameOld As String, filename As String, datafile As DataFileWrapper)
    Me.filename = filename
    Me.fileNameOld = fileNameOld
    Me.datafile = datafile
  End Sub

  Public Sub AddColumn(columnName As String, Optional colType As DataWriterColumnType = DataWriterColumnType.NormalValue) Implements IDataWriter.AddColumn
    ' A time column is always named "TIME" whatever name is passed, and its index is remembered so
    ' $TIMESTEP can be written.
    If colType = DataWriterColumnType.Time Then
      timeIndex = headerList.Count
      headerList.Add("TIME")
    Else
      headerList.Add(columnName)
    End If
  End Sub

  Public Sub WriteHeaders() Implements IDataWriter.WriteHeaders
    ReDim particleValues(headerList.Count - 1)
    valueCount = 0
  End Sub

  Public Function HeadersWritten() As Boolean Implements IDataWriter.HeadersWritten
    Return particleValues IsNot Nothing
  End Function

  Public Overloads Sub AddValue(value As Double) Implements IDataWriter.AddValue
    AddValueImpl(CSng(value))
  End Sub

  Public Overloads Sub AddValue(value As Single) Implements IDataWriter.AddValue
    AddValueImpl(value)
  End Sub

  Public Overloads Sub AddValue(Of T)(value As T) Implements IDataWriter.AddValue
    ' Convert.ToSingle throws for values that cannot be converted to a number.
    Dim v As Single = Convert.ToSingle(value)
    AddValueImpl(v)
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
    ' Stored as an OLE date in single precision; near 45000 days one step is 2^-8 day, about 5.6
    ' minutes.
    AddValueImpl(CSng(value.ToOADate()))
  End Sub

  Public Sub WriteValues() Implements IDataWriter.WriteValues
    ' The row array is stored by reference, so a fresh array is allocated for the next row.
    particleValuesList.Add(particleValues)
    ReDim particleValues(headerList.Count - 1)
    valueCount = 0
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' All rows are held until now; filename is cleared afterwards so a second Dispose or Close
    ' writes nothing.
    If filename IsNot Nothing Then
      Dim ci As CultureInfo = CultureInfo.InvariantCulture

      'Collect the header entries (note ends with a backslash)
      Dim hdr As New Text.StringBuilder()
      Dim numP As Integer = headerList.Count
      'Size of data entries.
      'Need 4 byte floats 
      'numP * 4 byte * number of particles
      Dim dataSize As Integer = 4 * numP * particleValuesList.Count
      'Header
      '================================================
      hdr.Append("\")
      hdr.AppendFormat(ci, "$CYT\{0}\", "SolraVik")
      hdr.AppendFormat(ci, "$CYTSN\{0}\", datafile.MeasurementSettings.CytoSettings.SerialNumber)
      'FCS 3.1 standard keywords
      hdr.AppendFormat(ci, "$BEGINANALYSIS\{0}\", 0)
      hdr.AppendFormat(ci, "$ENDANALYSIS\{0}\", 0)
      hdr.AppendFormat(ci, "$BEGINSTEXT\{0}\", 0)
      hdr.AppendFormat(ci, "$ENDSTEXT\{0}\", 0)
      hdr.AppendFormat(ci, "$NEXTDATA\{0}\", 0)
      'Standard keywords
      hdr.AppendFormat(ci, "$MODE\{0}\", "L")
      hdr.AppendFormat(ci, "$DATATYPE\{0}\", "F")
      ' BinaryWriter writes singles little-endian, which is what "1,2,3,4" declares.
      hdr.AppendFormat(ci, "$BYTEORD\{0}\", "1,2,3,4")
      hdr.AppendFormat(ci, "$TOT\{0}\", particleValuesList.Count)
      hdr.AppendFormat(ci, "$FIL\{0}\", Path.GetFileName(fileNameOld))
      hdr.AppendFormat(ci, "$DATE\{0:dd-MMM-yyyy}\", datafile.MeasurementInfo.MeasurementStart)
      hdr.AppendFormat(ci, "$BTIM\{0:HH:mm:ss}\", datafile.MeasurementInfo.MeasurementStart)
      hdr.AppendFormat(ci, "$TR\{0},{1}\", datafile.MeasurementSettings.TriggerChannel, CInt(datafile.MeasurementSettings.TriggerLevel1e))
      ' An empty value would read as an escaped delimiter, so empty optional keywords are left out.
      If Not String.IsNullOrEmpty(datafile.MeasurementSettings.UserRemarks) Then hdr.AppendFormat(ci, "$COM\{0}\", datafile.MeasurementSettings.UserRemarks)
      If Not String.IsNullOrEmpty(datafile.MeasurementSettings.TabName) Then hdr.AppendFormat(ci, "$PROJ\{0}\", datafile.MeasurementSettings.TabName)
      If timeIndex <> -1 Then
        headerList(timeIndex) = "TIME"
        hdr.AppendFormat(ci, "$TIMESTEP\{0}\", "1.0")
      End If
      'Parameters
      hdr.AppendFormat(ci, "$PAR\{0}\", numP)
      'Collect maxima through all values. For each column there is a maximum value
      'Just use maximum as column parameter.
      Dim maxes(numP - 1 + 1) As Single
      ' A column with no finite value keeps -1, and its $PnR becomes -1.
      For i As Integer = 0 To maxes.Length - 1
        maxes(i) = -1
      Next
      For pV As Integer = 0 To particleValuesList.Count - 1
        Dim x() As Single = particleValuesList(pV)
        For id As Integer = 0 To headerList.Count - 1
          Dim v As Single = x(id)
          ' NaN and infinities are skipped so they do not set the range.
          If ((Single.IsNaN(v)) Or (Single.IsInfinity(v))) Then
            Continue For
          End If
          If (maxes(id) < v) Then
            maxes(id) = v
          End If
        Next
      Next
      'Parameters part 2
      Dim parCount As Integer = 0
      For id As Integer = 0 To headerList.Count - 1
        parCount += 1
        hdr.AppendFormat(ci, "$P{0}B\{1}\", parCount, 32)
        hdr.AppendFormat(ci, "$P{0}E\{1}\", parCount, "0,0")
        hdr.AppendFormat(ci, "$P{0}N\{1}\", parCount, headerList(id))
        ' The range is the column maximum rounded up, e.g. 1023.2 gives 1024.
        hdr.AppendFormat(ci, "$P{0}R\{1}\", parCount, CLng(Math.Ceiling(maxes(id))))
      Next
      'Finally make byte arrays
      Dim hdrB() As Byte = System.Text.Encoding.UTF8.GetBytes(hdr.ToString())
      'Length of the data segment relative to start
      Dim dataStart As Integer = 58 + hdrB.Length + 22 + 10 + 10
      Dim textEndLen As Integer = dataStart.ToString().Length
      'Length of data segment relative to start of file
      dataStart = 58 + hdrB.Length + dataSize + 22 + 10 + 10
      Dim dataEndLen As Integer = dataStart.ToString().Length
      'First value
      Dim dataBegin As Integer = 58 + hdrB.Length + 22 + textEndLen + dataEndLen
      ' Zero-padded to the lengths counted above, so the data starts right after TEXT.
      Dim dataBeginStr As String = dataBegin.ToString("D" + textEndLen.ToString())
      'Last value
      Dim dataEnd As Integer = dataBegin + dataSize - 1
      Dim dataEndStr As String = dataEnd.ToString("D" + dataEndLen.ToString())
      Dim dataB() As Byte = System.Text.Encoding.UTF8.GetBytes(
          String.Format(ci, "$BEGINDATA\{0}\$ENDDATA\{1}\", dataBeginStr, dataEndStr)
          )
      ' "FCS3.1" padded to 10 characters plus six right-aligned 8-character fields gives 58 bytes,
      ' which is why TEXT starts at 58; the zero analysis offsets mean none. Data offsets too wide
      ' for their fields are given as 0 there, and only $BEGINDATA/$ENDDATA hold them (FCS 3.1).
      Dim dataInHeader As Boolean = dataEnd <= 99999999
      Dim fcsHeader() As Byte = System.Text.Encoding.UTF8.GetBytes(
          String.Format(ci, "FCS3.1    {0,8:D}{1,8:D}{2,8:D}{3,8:D}{4,8:D}{5,8:D}",
                        58, 58 + hdrB.Length + dataB.Length - 1, If(dataInHeader, dataBegin, 0), If(dataInHeader, dataEnd, 0),
                        0, 0)
          )
      ' File.Create overwrites any existing file.
      Using fcsFile As New BinaryWriter(System.IO.File.Create(filename), System.Text.Encoding.UTF8)
        fcsFile.Write(fcsHeader)
        fcsFile.Write(hdrB)
        fcsFile.Write(dataB)
        ' Rows go out in the order they were added, each as headerList.Count singles.
        For pP As Integer = 0 To particleValuesList.Count - 1
          Dim x() As Single = particleValuesList(pP)
          For pC As Integer = 0 To headerList.Count - 1
            Dim sng As Single = x(pC)
            fcsFile.Write(sng)
          Next
        Next
      End Using
      filename = Nothing
    End If
  End Sub

  Private Sub AddValueImpl(v As Single)
    particleValues(valueCount) = v
    valueCount += 1
  End Sub

  Public Sub Close() Implements IDataWriter.Close
    Me.Dispose()
  End Sub
End Class
