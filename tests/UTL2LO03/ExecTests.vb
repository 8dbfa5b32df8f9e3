Imports System.IO
Imports System.Text
Imports UTL2LO03
Imports Xunit

' UTL2LO03: Exec, the log4net-free logger, set up by the test's app.config
' (LogLevel Warn, append, 200B, two backups).
Public Class ExecTests


    ''' <summary>
    ''' Tests the level filter and the two-step setup: Configure(props) alone neither creates the
    ''' log folder nor lets a line through, and the parameterless Configure then opens the file.
    ''' </summary>
    <Fact>
    Public Sub WritesOnlyFromTheConfiguredLevelAndOnlyAfterConfigure()
        ' A fresh GUID-named folder, so the Directory.Exists check below can only see what this
        ' test created.
        Dim saveDir As String = Path.Combine(Path.GetTempPath(), "exec_" & Guid.NewGuid().ToString("N"))
        Dim props As New Hashtable()
        props("DRANOLIX_Logfile_SavePath") = saveDir
        props("DRANOLIX_LICENSE_ID") = "L1"
        Dim log As New Exec()
        log.Configure(props)
        log.Error("before configure")
        Assert.False(Directory.Exists(saveDir))

        log.Configure()
        log.Debug("debug line")
        log.Info("info line")
        log.Warn("warn line")
        log.Error("error line")

        ' The file name joins exec_ with the licence ID under UTL/log in the save path, and it is
        ' read as Shift_JIS.
        Dim text As String = File.ReadAllText(Path.Combine(saveDir, "UTL", "log", "exec_L1.log"), Encoding.GetEncoding("shift_jis"))
        Assert.DoesNotContain("debug line", text)
        Assert.DoesNotContain("info line", text)
        Assert.DoesNotContain("before configure", text)
        Assert.Contains(" WARN warn line", text)
        Assert.Contains(" ERROR error line", text)
    End Sub

    <Fact>
    Public Sub RotatesTheFileOnceItReachesTheSizeLimit()
        Dim saveDir As String = Path.Combine(Path.GetTempPath(), "exec_" & Guid.NewGuid().ToString("N"))
        Dim props As New Hashtable()
        props("DRANOLIX_Logfile_SavePath") = saveDir
        props("DRANOLIX_LICENSE_ID") = "L2"
        Dim log As New Exec()
        log.Configure(props)
        log.Configure()
        ' Each line is about 70 bytes: the fourth write finds the file past 200 bytes.
        For i As Integer = 1 To 4
            ' The Japanese text takes two bytes a character in Shift_JIS, and those bytes count
            ' toward the 200-byte limit.
            log.Warn("ログ行 " & i.ToString() & New String("x"c, 40))
        Next

        Dim logDir As String = Path.Combine(saveDir, "UTL", "log")
        Dim names As String() = Directory.GetFiles(logDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        ' One rotation makes only the .1 backup, though two backups are allowed.
        Assert.Equal({"exec_L2.log", "exec_L2.log.1"}, names)
        Dim sjis As Encoding = Encoding.GetEncoding("shift_jis")
        Dim current As String = File.ReadAllText(Path.Combine(logDir, "exec_L2.log"), sjis)
        Dim backup As String = File.ReadAllText(Path.Combine(logDir, "exec_L2.log.1"), sjis)
        Assert.Contains("ログ行 4", current)
        Assert.DoesNotContain("ログ行 3", current)
        Assert.Contains("ログ行 1", backup)
        Assert.Contains("ログ行 3", backup)
    End Sub

End Class
