Imports System.IO
Imports UTL2LO03
Imports Xunit

' UTL2LO03: the programs set two environment keys, configure log4net and log.
Public Class LoggerTests

    ''' <summary>
    ''' Every AppLog level, the timing pair and WSMessageLog land in the one file named by the
    ''' licence ID under UTL/log.
    ''' </summary>
    <Fact>
    Public Sub LinesLandInTheFileBuiltFromTheEnvironmentKeys()
        Dim saveDir As String = Path.Combine(Path.GetTempPath(), "logger_" & Guid.NewGuid().ToString("N"))
        Dim props As New Hashtable()
        props("DRANOLIX_Logfile_SavePath") = saveDir
        props("DRANOLIX_LICENSE_ID") = "LIC0001"
        ' Configure takes the save folder and licence ID from the two keys of the table.
        Logger.Configure(props)

        Logger.AppLog.Info("UTL3PM01", "user1", "info line")
        Logger.AppLog.Warn("UTL3PM01", "user1", "warn line")
        Logger.AppLog.Error("UTL3PM01", "user1", "error line")
        Logger.AppLog.Debug("UTL3PM01", "user1", "debug line")
        ' The same variable goes to LogPFS and then LogPFE, and the end line carries the elapsed
        ' time.
        Dim sw As Object = Nothing
        Logger.AppLog.LogPFS(sw, "Cls", "Func", "timed")
        Logger.AppLog.LogPFE(sw, "Cls", "Func", "timed")
        Logger.WSMessageLog.Info("UTL2WC02", "user1", "DataAccessService", "DoAccess", "ws line")
        ' Shutdown flushes and closes the appenders, so the whole file can be read.
        log4net.LogManager.Shutdown()

        Dim text As String = File.ReadAllText(Path.Combine(saveDir, "UTL", "log", "LIC0001.log"))
        ' Levels are padded to five characters, hence the two spaces after INFO and WARN.
        Assert.Contains("INFO  UTL3PM01 user1 info line", text)
        Assert.Contains("WARN  UTL3PM01 user1 warn line", text)
        Assert.Contains("ERROR UTL3PM01 user1 error line", text)
        Assert.Contains("DEBUG UTL3PM01 user1 debug line", text)
        Assert.Contains(",<PF-S>,Cls Func(), ★Start★ timed", text)
        Assert.Contains(",<PF-E>,Cls Func(), ★End★ timed elapsed time,", text)
        Assert.Contains("UTL2WC02 user1 DataAccessService DoAccess ws line", text)
    End Sub

End Class
