Imports System.IO
Imports System.Threading
Imports Xunit
Imports SolraVik.Remote

''' <summary>
''' One file server (MultiThreadedServer on the client's fixed request port 6662) and one FileClient
''' for the whole class, both on loopback; TEMP points to a private folder.
''' </summary>
Public Class RemoteFixture
    Implements IDisposable

    ' Not from Path.GetTempPath: Mono keeps the first temp path it gives out.
    Public ReadOnly Root As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "remotetests_" & Guid.NewGuid().ToString("N"))
    Public ReadOnly SyncDir As String
    Public ReadOnly Server As MultiThreadedServer
    Public ReadOnly Client As FileClient
    Public ReadOnly Lists As New Concurrent.ConcurrentQueue(Of RFile.FileList)

    Public Sub New()
        Dim temp = Path.Combine(Root, "temp")
        Directory.CreateDirectory(temp)
        For Each v In {"TEMP", "TMP", "TMPDIR"}
            Environment.SetEnvironmentVariable(v, temp)
        Next
        ' Mono fixes the temp folder at start, so leftovers of an earlier run are removed there.
        For Each f In Directory.GetFiles(Path.GetTempPath(), "*.dat").Where(
                Function(x) Path.GetFileName(x) = "CytoUSBSendList.dat" OrElse Path.GetFileName(x).StartsWith("tmpSplitFile"))
            IO.File.Delete(f)
        Next
        SyncDir = Path.Combine(Root, "sync")
        Directory.CreateDirectory(SyncDir)
        Server = New MultiThreadedServer(6662, SyncDir)
        Client = New FileClient()
        Client.Remotesettings.ServerAddress = "127.0.0.1"
        Client.Remotesettings.SerNr = "TestInstrument"
        Client.Remotesettings.BandWidth = 0
        Client.Remotesettings.DefaultDownloadLocation = Path.Combine(Root, "download") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Path.Combine(Root, "download"))
        AddHandler Client.ls, Sub(f) Lists.Enqueue(f)
        WaitListening()
        Client.init()
    End Sub

    ''' <summary>
    ''' Waits (bounded) until the server listens for port requests: it stops listening for about a
    ''' second after each client drops, and a request then costs the client a 15 s retry.
    ''' </summary>
    Public Sub WaitListening()
        Dim sw = Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < 5000
            If Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpListeners().Any(Function(ep) ep.Port = 6662) Then Return
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Waits (bounded) until the client's queue is empty.</summary>
    Public Function WaitIdle(timeoutMs As Integer) As Boolean
        Dim sw = Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < timeoutMs
            If Client.Tasks.Count = 0 Then Return True
            Thread.Sleep(20)
        End While
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Close()
    End Sub
End Class

Public Class RemoteTests
    Implements IClassFixture(Of RemoteFixture)

    Private ReadOnly _f As RemoteFixture

    Public Sub New(f As RemoteFixture)
        _f = f
    End Sub

    Private Function MakeFile(name As String, size As Integer) As String
        Dim dir = Path.Combine(_f.Root, "local")
        Directory.CreateDirectory(dir)
        Dim p = Path.Combine(dir, name)
        Dim data(size - 1) As Byte
        Call New Random(size).NextBytes(data)
        IO.File.WriteAllBytes(p, data)
        Return p
    End Function

    Private Function ServerPath(name As String) As String
        Return Path.Combine(_f.SyncDir, "TestInstrument", name)
    End Function

    Private Function LastListNames() As List(Of String)
        Dim l As RFile.FileList = _f.Lists.Last()
        Return l.FileManager.Files.Select(Function(x) Path.GetFileName(x.FilePath)).ToList()
    End Function

    Private Sub Run(job As Action)
        _f.WaitListening()
        job()
        Assert.True(_f.WaitIdle(10000), "the client did not finish its tasks")
    End Sub

    <Fact>
    Public Sub UploadSmallFileAndList()
        Dim local = MakeFile("small.bin", 5000)
        Run(Sub() _f.Client.UploadFile(local))
        Assert.Equal(IO.File.ReadAllBytes(local), IO.File.ReadAllBytes(ServerPath("small.bin")))
        Assert.Contains("small.bin", LastListNames())
    End Sub

    <Fact>
    Public Sub AnUnreadableDataFileStaysOnTheServerOutOfTheList()
        Dim local = MakeFile("partly.cyz", 4000)
        Run(Sub() _f.Client.UploadFile(local))
        Assert.True(IO.File.Exists(ServerPath("partly.cyz")))
        Assert.DoesNotContain("partly.cyz", LastListNames())
    End Sub

    <Fact>
    Public Sub UploadMultiPartFileAndDownloadIt()
        Dim local = MakeFile("big.bin", 2500000)
        Run(Sub() _f.Client.UploadFile(local))
        Assert.Equal(IO.File.ReadAllBytes(local), IO.File.ReadAllBytes(ServerPath("big.bin")))

        Run(Sub() _f.Client.DownloadFile("big.bin"))
        Assert.Equal(IO.File.ReadAllBytes(local), IO.File.ReadAllBytes(Path.Combine(_f.Root, "download", "big.bin")))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheFileFromTheServer()
        Dim local = MakeFile("gone.bin", 3000)
        Run(Sub() _f.Client.UploadFile(local))
        Assert.True(IO.File.Exists(ServerPath("gone.bin")))

        Run(Sub() _f.Client.DeleteFile("gone.bin"))
        Assert.False(IO.File.Exists(ServerPath("gone.bin")))
        Assert.DoesNotContain("gone.bin", LastListNames())
    End Sub
End Class
