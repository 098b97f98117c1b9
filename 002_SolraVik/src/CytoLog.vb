''' <summary>
''' Starts log4net for a program from a configuration file kept in the settings folder.
''' </summary>
Public Module CytoLog

    ''' <summary>
    ''' Configures log4net from settingsDir\configFile; when that file is not there yet, the copy shipped
    ''' beside the program is put there first. The log files go to logDir (log4net property LogDir).
    ''' </summary>
    Public Sub InitializeLogging(ByVal logDir As String, ByVal settingsDir As String, ByVal configFile As String, ByVal appName As String)
        IO.Directory.CreateDirectory(logDir)
        IO.Directory.CreateDirectory(settingsDir)
        Dim configPath As String = IO.Path.Combine(settingsDir, configFile)
        Dim shipped As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, configFile)
        If Not IO.File.Exists(configPath) AndAlso IO.File.Exists(shipped) Then IO.File.Copy(shipped, configPath)
        log4net.GlobalContext.Properties("LogDir") = logDir
        log4net.GlobalContext.Properties("AppName") = appName
        log4net.Config.XmlConfigurator.ConfigureAndWatch(New IO.FileInfo(configPath))
    End Sub

    Public Sub LogAssemblyVersion(ByVal asm As Reflection.Assembly)
        log4net.LogManager.GetLogger(GetType(CytoLog)).InfoFormat("{0} version {1}", asm.GetName().Name, asm.GetName().Version)
    End Sub

End Module
