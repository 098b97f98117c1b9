Imports System.IO
Imports System.Net.Sockets
Imports SolraVik.Interfaces.IPostableData
Imports System.Runtime.CompilerServices
Namespace Remote.RFile
<System.Serializable()>
Public MustInherit Class SerializedObjectForTCP
    Public MustOverride ReadOnly Property Type As SType
End Class

<System.Serializable()>
Public Class File
    Inherits SerializedObjectForTCP

    Protected _data As Byte()
    Protected _filename As String
    Protected _relativeDir As String

    Private _instrumnent As String

    Sub New(Filename As String, relativeDir As String, instrument As String)
        _filename = Filename
        _relativeDir = relativeDir
        _instrumnent = instrument

        _data = My.Computer.FileSystem.ReadAllBytes(relativeDir & Filename)
    End Sub

    Protected Sub New(Filename As String, relativeDir As String, noReading As Object, instrument As String)
        _filename = Filename
        _relativeDir = relativeDir
        _instrumnent = instrument
    End Sub

    Public ReadOnly Property RelativeDir
        Get
            Return _relativeDir
        End Get
    End Property

    Public ReadOnly Property Data As Byte()
        Get
            Return _data
        End Get
    End Property

    Public ReadOnly Property Filename As String
        Get
            Return _filename
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.File
        End Get
    End Property

    Public ReadOnly Property Instrument As String
        Get
            Return _instrumnent
        End Get
    End Property
End Class

<System.Serializable()>
Public Class SplittedFilePart
    Inherits File

    Private _nparts As Integer
    Private _part As Integer
    Private _offset As Long
    Private _count As Long

    Private _writtenToFile As Boolean = False

    Sub New(Filename As String, relativeDir As String, Part As Integer, NumberOfParts As Integer, offset As Long, count As Long, instrument As String)
        MyBase.New(Filename, relativeDir, True, instrument)

        _part = Part
        _nparts = NumberOfParts
        _offset = offset
        _count = count
    End Sub

    Public ReadOnly Property WrittenToFile
        Get
            Return _writtenToFile
        End Get
    End Property

    Public Sub read()
        Dim fs As New FileStream(RelativeDir & Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
        fs.Position = _offset
        If _offset + _count > fs.Length Then
            ReDim _data(fs.Length - _offset)
            fs.Read(_data, 0, _data.Length)
        Else
            ReDim _data(_count)
            fs.Read(_data, 0, _count)
        End If
        fs.Close()
    End Sub

    Public Sub WriteAndForget(newFilePath As String)
        If Not My.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(newFilePath)) Then
            My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(newFilePath))
        End If

        Dim fs As New FileStream(newFilePath, FileMode.Append)
        Try
            fs.Position = _offset
        Catch ex As IO.IOException
            fs.Close()
            My.Computer.FileSystem.DeleteFile(newFilePath)
            fs = New FileStream(newFilePath, FileMode.Append)
            fs.Position = _offset
        End Try
        Try
            fs.Write(_data, 0, _data.Length - 1)
        Finally
            fs.Close()
        End Try

        _writtenToFile = True
        forget()
    End Sub

    ' Remove the data to freeup the memory
    Public Sub forget()
        _data = Nothing
    End Sub

    Public ReadOnly Property numberOfParts As Integer
        Get
            Return _nparts
        End Get
    End Property

    Public ReadOnly Property Part As Integer
        Get
            Return _part
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.SplittedFilePart
        End Get
    End Property
End Class

''' <summary>
''' This class creates a SplittedFilePart array
''' </summary>
<System.Serializable()>
Public Class SplittedFile
    Inherits SerializedObjectForTCP

    Private _fileparts As SplittedFilePart()
    Private _partSizes As Long
    Private _Filename As String
    Private _relativeDir As String
    Private _nParts As Integer

    Private _FileExists As Boolean = False

    Private _instrumnent As String

    Private _email As String

    ''' <summary>
    ''' Splits a file into parts to send it to a client/server
    ''' </summary>
    ''' <param name="Filename">The filename.</param>
    ''' <param name="relativeDir">THe original dir.</param>
    ''' <param name="PartSizes">Size of split parts.</param>
    ''' <param name="instrument">The instrument, the file belongs to.</param>
    Sub New(Filename As String, relativeDir As String, PartSizes As Long, instrument As String)
        _partSizes = PartSizes
        _Filename = Filename
        _relativeDir = relativeDir
        _instrumnent = instrument

        ' Splits the file in file parts
        If My.Computer.FileSystem.FileExists(relativeDir & Filename) Then
            Dim fileLen As Long = My.Computer.FileSystem.GetFileInfo(relativeDir & Filename).Length
            _nParts = Math.Ceiling(fileLen / PartSizes)
            ReDim _fileparts(_nParts - 1)

            For i As Integer = 0 To _nParts - 1
                _fileparts(i) = New SplittedFilePart(Filename, relativeDir, i, _nParts, i * PartSizes, PartSizes, instrument)
            Next

            _FileExists = True
        End If
    End Sub

    Public ReadOnly Property Instrument As String
        Get
            Return _instrumnent
        End Get
    End Property

    Public ReadOnly Property Email As String
        Get
            Return _email
        End Get
    End Property

    Public ReadOnly Property RelativeDir
        Get
            Return _relativeDir
        End Get
    End Property

    Public ReadOnly Property Filename As String
        Get
            Return _Filename
        End Get
    End Property

    Public ReadOnly Property Parts As SplittedFilePart()
        Get
            Return _fileparts
        End Get
    End Property

    Public ReadOnly Property NumberOfParts As Integer
        Get
            Return _nParts
        End Get
    End Property

    ''' <summary>
    ''' Returns the type of the class
    ''' </summary>
    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.SplittedFile
        End Get
    End Property
End Class

<System.Serializable()>
Public Class AllocatedPort
    Inherits SerializedObjectForTCP

    Private _port As Integer
    Sub New(port As Integer)
        _port = port
    End Sub

    Public ReadOnly Property Port As String
        Get
            Return CStr(_port)
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.AllocatedPort
        End Get
    End Property
End Class

<System.Serializable()>
Public Class RequestPort
    Inherits SerializedObjectForTCP

    Private _filename As String

    Sub New()
    End Sub

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.RequestPort
        End Get
    End Property
End Class

<System.Serializable()>
Public Class RequestFileList
    Inherits SerializedObjectForTCP

    Private _name As String
    Private _originalDir As String
    Private _ext As String

    Sub New(name As String, ext As String)
        _name = name
        _ext = ext
    End Sub

    Public Sub New()

    End Sub

    Public ReadOnly Property FileListName
        Get
            Return _name
        End Get
    End Property

    ''' <summary>
    ''' When the data is an array of strings, the extension is appended with
    ''' the extension which is used as filter of the file names.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Extension As String
        Get
            Return _ext
        End Get
    End Property

    Public ReadOnly Property OriginalDir
        Get
            Return _originalDir
        End Get
    End Property


    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.RequestFileList
        End Get
    End Property
End Class

<System.Serializable()>
Public Class RequestSplittedFile
    Inherits SerializedObjectForTCP

    Private _name As String
    Private _originalDir As String
    Private _instrument As String
    Private _email As String

    Sub New(name As String, instrument As String)
        _name = name
        _instrument = instrument
    End Sub

    Public Sub New()

    End Sub

    Public ReadOnly Property Instrument As String
        Get
            Return _instrument
        End Get
    End Property

    Public ReadOnly Property Email As String
        Get
            Return _email
        End Get
    End Property

    Public ReadOnly Property FileListName
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property OriginalDir
        Get
            Return _originalDir
        End Get
    End Property


    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.RequestSplittedFile
        End Get
    End Property
End Class


<System.Serializable()>
Public Class DeleteFile
    Inherits SerializedObjectForTCP

    Private _name As String
    Private _originalDir As String
    Private _instrument As String
    Private _email As String

    Sub New(name As String, instrument As String)
        _name = name
        _instrument = instrument
    End Sub

    Public Sub New()

    End Sub

    Public ReadOnly Property Instrument As String
        Get
            Return _instrument
        End Get
    End Property

    Public ReadOnly Property Email As String
        Get
            Return _email
        End Get
    End Property

    Public ReadOnly Property FileListName
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property OriginalDir
        Get
            Return _originalDir
        End Get
    End Property


    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.DeleteFile
        End Get
    End Property
End Class


<System.Serializable()>
Public Class FileList
    Inherits SerializedObjectForTCP

    Private _fm As Data.DataBase.FileManager

    Sub New(dir As String, ext As String)
        _fm = New Data.DataBase.FileManager(dir, ext)
    End Sub

    Public ReadOnly Property FileManager As Data.DataBase.FileManager
        Get
            Return _fm
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.FilePathList
        End Get
    End Property
End Class

<System.Serializable()>
Public Class Errort
    Inherits SerializedObjectForTCP

    Private _message As String

    Sub New(message As String)
        _message = message
    End Sub

    Public ReadOnly Property Message As String
        Get
            Return _message
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.Errort
        End Get
    End Property
End Class

<System.Serializable()>
Public Class RequestFilePartID
    Inherits SerializedObjectForTCP

    Private _partID As Integer
    Private _finished As Boolean
    Private _file As String

    Sub New(id As Integer, filename As String)
        _partID = id
        _file = filename
    End Sub

    Sub New(Finished As Boolean, filename As String)
        _finished = Finished
        _partID = -1
        _file = filename
    End Sub

    Public ReadOnly Property Filename As String
        Get
            Return _file
        End Get
    End Property

    Public ReadOnly Property Finished
        Get
            Return _finished
        End Get
    End Property

    Public ReadOnly Property PartID
        Get
            Return _partID
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.RequestFilePartID
        End Get
    End Property
End Class

<System.Serializable()>
Public Class RequestFilePart
    Inherits SerializedObjectForTCP

    Private _partID As Integer
    Private _file As String

    Sub New(id As Integer, filename As String)
        _partID = id
        _file = filename
    End Sub

    Public ReadOnly Property Filename As String
        Get
            Return _file
        End Get
    End Property

    Public ReadOnly Property PartID
        Get
            Return _partID
        End Get
    End Property

    Public Overrides ReadOnly Property Type As SType
        Get
            Return SType.RequestFilePart
        End Get
    End Property
End Class
End Namespace
