' Stand-in for csmatio's array types (csmatio.types; not served), written from its caller
' SolraVik's MAT_Writer: a cell array, a char array and a single-precision matrix, each able to
' give its MAT-file level 5 miMATRIX element (array flags, dimensions, name, real data).
Imports System.IO

Namespace csmatio.types

    Public MustInherit Class MLArray
        Public ReadOnly Property Name As String
        Public ReadOnly Property Dimensions As Integer()

        Protected Sub New(name As String, dimensions As Integer())
            Me.Name = name
            Me.Dimensions = dimensions
        End Sub

        ''' <summary>The mxClass number of the array flags.</summary>
        Protected MustOverride ReadOnly Property ClassType As Integer
        ''' <summary>Writes the data sub-elements that follow the name.</summary>
        Protected MustOverride Sub WriteData(w As BinaryWriter)

        ''' <summary>Writes the whole miMATRIX element; elements inside a cell go without a name.</summary>
        Friend Sub WriteMatrix(w As BinaryWriter, withName As Boolean)
            Using ms As New MemoryStream, body As New BinaryWriter(ms)
                WriteElement(body, MiUInt32, BitConverter.GetBytes(CLng(ClassType)))
                WriteElement(body, MiInt32, Dimensions.SelectMany(Function(d) BitConverter.GetBytes(d)).ToArray())
                WriteElement(body, MiInt8, Text.Encoding.ASCII.GetBytes(If(withName, Name, "")))
                WriteData(body)
                body.Flush()
                WriteElement(w, MiMatrix, ms.ToArray())
            End Using
        End Sub

        Friend Const MiInt8 As Integer = 1, MiInt32 As Integer = 5, MiUInt32 As Integer = 6, MiSingle As Integer = 7, MiMatrix As Integer = 14, MiUInt16 As Integer = 4

        ''' <summary>Tag (type, byte count), the bytes, then zeros up to the next 8-byte boundary.</summary>
        Protected Shared Sub WriteElement(w As BinaryWriter, type As Integer, data As Byte())
            w.Write(type)
            w.Write(data.Length)
            w.Write(data)
            w.Write(New Byte((8 - data.Length Mod 8) Mod 8 - 1) {})
        End Sub
    End Class

    ''' <summary>A cell array; cells are stored column by column as MATLAB does.</summary>
    Public Class MLCell
        Inherits MLArray
        Private ReadOnly _cells As MLArray()

        Public Sub New(name As String, dimensions As Integer())
            MyBase.New(name, dimensions)
            _cells = New MLArray(dimensions.Aggregate(1, Function(a, d) a * d) - 1) {}
        End Sub

        Default Public Property Item(m As Integer, n As Integer) As MLArray
            Get
                Return _cells(m + n * Dimensions(0))
            End Get
            Set(value As MLArray)
                _cells(m + n * Dimensions(0)) = value
            End Set
        End Property

        Protected Overrides ReadOnly Property ClassType As Integer = 1
        Protected Overrides Sub WriteData(w As BinaryWriter)
            For Each c In _cells
                c.WriteMatrix(w, False)
            Next
        End Sub
    End Class

    ''' <summary>A 1-by-n char array holding the string as UTF-16 code units.</summary>
    Public Class MLChar
        Inherits MLArray
        Private ReadOnly _value As String

        Public Sub New(name As String, value As String)
            MyBase.New(name, {1, value.Length})
            _value = value
        End Sub

        Protected Overrides ReadOnly Property ClassType As Integer = 4
        Protected Overrides Sub WriteData(w As BinaryWriter)
            WriteElement(w, MiUInt16, Text.Encoding.Unicode.GetBytes(_value))
        End Sub
    End Class

    ''' <summary>A single-precision matrix given as rows of equal length.</summary>
    Public Class MLSingle
        Inherits MLArray
        Private ReadOnly _rows As Single()()

        Public Sub New(name As String, rows As Single()())
            MyBase.New(name, {rows.Length, rows(0).Length})
            _rows = rows
        End Sub

        Protected Overrides ReadOnly Property ClassType As Integer = 7
        Protected Overrides Sub WriteData(w As BinaryWriter)
            Dim columnMajor = Enumerable.Range(0, Dimensions(1)).SelectMany(Function(c) _rows.Select(Function(r) r(c)))
            WriteElement(w, MiSingle, columnMajor.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
        End Sub
    End Class

End Namespace
