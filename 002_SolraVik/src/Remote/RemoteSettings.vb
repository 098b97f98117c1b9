Namespace Remote
    ''' <summary>
    ''' How the database works with the remote file server.
    ''' </summary>
    Public Enum Mode
        NoRemote
        OfflineMode
        SendToDalreNia
    End Enum

    ''' <summary>
    ''' Where and how the FileClient reaches the file server; queued tasks carry a copy.
    ''' </summary>
    <Serializable()>
    Public Class RemoteSettings
        Property ServerAddress As String
        Property Port As Integer = 6662
        ''' <summary>Instrument name; the server keeps the files in a folder of this name.</summary>
        Property SerNr As String
        ''' <summary>Upload limit in kB/s, 0 for none.</summary>
        Property BandWidth As Integer = 1000
        Property Mode As Mode
        ''' <summary>Prefix put before the name of a downloaded file (a folder with its separator).</summary>
        Property DefaultDownloadLocation As String

        Public Sub New()
        End Sub

        Public Sub New(mode As Mode)
            Me.Mode = mode
        End Sub
    End Class
End Namespace
