' Stand-in for csmatio's MatFileWriter (csmatio.io; not served), written from its caller SolraVik's
' MAT_Writer: the constructor writes a MATLAB level 5 MAT-file (128-byte header, then one
' miMATRIX element per array). The data is always written uncompressed; the compress flag is
' accepted and not used.
Imports System.IO
Imports csmatio.types

Namespace csmatio.io

    Public Class MatFileWriter
        Public Sub New(writer As BinaryWriter, data As IEnumerable(Of MLArray), compress As Boolean)
            Dim header = "MATLAB 5.0 MAT-file, Platform: " & Environment.OSVersion.Platform.ToString() &
                       ", Created on: " & Date.Now.ToString("ddd MMM dd HH:mm:ss yyyy", Globalization.CultureInfo.InvariantCulture)
            writer.Write(Text.Encoding.ASCII.GetBytes(header.PadRight(116).Substring(0, 116)))
            writer.Write(New Byte(7) {})       ' no subsystem data
            writer.Write(CShort(&H100))       ' version
            writer.Write(New Byte() {AscW("I"c), AscW("M"c)}) ' little-endian indicator
            For Each a In data
                a.WriteMatrix(writer, True)
            Next
            writer.Flush()
        End Sub
    End Class

End Namespace
