Imports System.IO
Imports csmatio.io
Imports csmatio.types
Imports Xunit

''' <summary>The MAT export (job 21) rests on the csmatio stand-in writing MATLAB level 5 files.</summary>
Public Class MatFileTests

    <Fact>
    Public Sub WritesLevel5HeaderCellOfCharsAndSingleMatrix()
        Dim headers As New MLCell("ColumnHeaders", New Integer() {2, 1})
        headers(0, 0) = New MLChar("a", "FWS")
        headers(1, 0) = New MLChar("b", "Fl Red")
        Dim data As New MLSingle("ListmodeData", {New Single() {1, 2, 3}, New Single() {4, 5, 6}})
        Dim path = IO.Path.GetTempFileName()
        Using w As New BinaryWriter(File.Open(path, FileMode.Create))
            Dim unused As New MatFileWriter(w, New List(Of MLArray) From {headers, data}, True)
        End Using
        Dim r As New BinaryReader(New MemoryStream(File.ReadAllBytes(path)))
        File.Delete(path)

        Assert.StartsWith("MATLAB 5.0 MAT-file", Text.Encoding.ASCII.GetString(r.ReadBytes(116)))
        r.ReadBytes(8)
        Assert.Equal(&H100S, r.ReadInt16())
        Assert.Equal("IM", Text.Encoding.ASCII.GetString(r.ReadBytes(2)))

        ' The cell: miMATRIX, flags with class mxCELL (1), dims 2x1, name, then one miMATRIX per cell.
        Dim cellEnd = ReadTag(r, 14) + r.BaseStream.Position
        Assert.Equal(0, cellEnd Mod 8)
        ReadTag(r, 6) : Assert.Equal(1, r.ReadInt32() And &HFF) : r.ReadInt32()
        ReadTag(r, 5) : Assert.Equal({2, 1}, {r.ReadInt32(), r.ReadInt32()})
        Assert.Equal("ColumnHeaders", Text.Encoding.ASCII.GetString(r.ReadBytes(ReadTag(r, 1)))) : r.ReadBytes(3)
        ReadTag(r, 14)
        ReadTag(r, 6) : Assert.Equal(4, r.ReadInt32() And &HFF) : r.ReadInt32()
        ReadTag(r, 5) : Assert.Equal({1, 3}, {r.ReadInt32(), r.ReadInt32()})
        Assert.Equal(0, ReadTag(r, 1))
        Assert.Equal("FWS", Text.Encoding.Unicode.GetString(r.ReadBytes(ReadTag(r, 4))))

        ' The matrix: class mxSINGLE (7), dims 2x3, values column by column.
        r.BaseStream.Position = cellEnd
        ReadTag(r, 14)
        ReadTag(r, 6) : Assert.Equal(7, r.ReadInt32() And &HFF) : r.ReadInt32()
        ReadTag(r, 5) : Assert.Equal({2, 3}, {r.ReadInt32(), r.ReadInt32()})
        Assert.Equal("ListmodeData", Text.Encoding.ASCII.GetString(r.ReadBytes(ReadTag(r, 1)))) : r.ReadBytes(4)
        Assert.Equal(24, ReadTag(r, 7))
        Assert.Equal({1.0F, 4, 2, 5, 3, 6}, Enumerable.Range(0, 6).Select(Function(i) r.ReadSingle()).ToArray())
        Assert.Equal(r.BaseStream.Length, r.BaseStream.Position)
    End Sub

    ''' <summary>Reads an element tag, checks its type and returns its byte count.</summary>
    Private Shared Function ReadTag(r As BinaryReader, type As Integer) As Integer
        Assert.Equal(type, r.ReadInt32())
        Return r.ReadInt32()
    End Function

End Class
