''' <summary>What a column holds; FCS_Writer names a Time column "TIME" and writes $TIMESTEP.</summary>
Public Enum DataWriterColumnType
    NormalValue
    Id
    Time
End Enum

''' <summary>
''' A table written row by row: columns first (AddColumn, then WriteHeaders), then per row the values
''' in column order and WriteValues; Close ends the file. Implemented by CSV_Writer, FCS_Writer,
''' MAT_Writer and MultiWriter.
''' </summary>
Public Interface IDataWriter
    Sub AddColumn(columnName As String, Optional colType As DataWriterColumnType = DataWriterColumnType.NormalValue)
    Sub WriteHeaders()
    Function HeadersWritten() As Boolean
    Sub AddValue(value As Single)
    Sub AddValue(value As Double)
    Sub AddValue(Of T)(value As T)
    Sub AddTimeValue(value As Date, format As String)
    Sub AddValues(Of T)(values As T())
    Sub AddValues(values As Single())
    Sub AddValues(values As Double())
    Sub WriteValues()
    Sub Close()
End Interface
