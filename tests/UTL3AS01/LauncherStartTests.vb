Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports UTL2WC02
Imports Xunit

' UTL3AS01: the launcher's start, the built exe under mono from Main: splash, sorry check,
' already running, data-centre switch, data folders, licence file. With a licence file it ends at
' the licence lookup (UTL2WC020001), which the stand-in refuses; without one the registration
' wizard of UTL2WC02 opens. Its log goes to Mono's ApplicationData, here a folder of the test.
Public Class LauncherStartTests
    Implements IDisposable

    Private Const Title As String = "アプリケーション起動"
    Private Const CommunicatorTitle As String = "起動時通信"
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "UTL3AS01_start_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly licenceFile As String
    Private ReadOnly savedLicence As Byte()
    Private ReadOnly configFile As String = Path.Combine(UpdateCheckTests.BinDir, "renvofen.config")
    Private ReadOnly savedConfig As Byte() = File.ReadAllBytes(configFile)
    Private ReadOnly savedHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    Private ReadOnly savedPath As String = Environment.GetEnvironmentVariable("MONO_PATH")

    Public Sub New()
        LicenceUtil.GetLicenceFilePath(licenceFile)
        licenceFile = licenceFile.Replace("\", "/")
        savedLicence = If(File.Exists(licenceFile), File.ReadAllBytes(licenceFile), Nothing)
        ' As installed: the all-users data folder (CmnAppDataDir) and a licence file whose hash ID
        ' the stand-in knows no licence for.
        Directory.CreateDirectory(Path.GetDirectoryName(licenceFile))
        File.WriteAllText(licenceFile, "HASH-AS01-START")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        ' The switch program is started by a path joined with "\": under Mono it finds its dlls so.
        Environment.SetEnvironmentVariable("MONO_PATH", UpdateCheckTests.BinDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", savedHome)
        Environment.SetEnvironmentVariable("MONO_PATH", savedPath)
        StubServer.SetLifeCheck("primary", "open")
        StubServer.SetLifeCheck("secondary", "open")
        File.WriteAllBytes(configFile, savedConfig)
        If savedLicence Is Nothing Then File.Delete(licenceFile) Else File.WriteAllBytes(licenceFile, savedLicence)
        If Directory.Exists(home) Then Directory.Delete(home, True)
    End Sub

    ''' <summary>A key of renvofen.config; with a value, it is set first.</summary>
    Private Function Setting(ByVal key As String, Optional ByVal value As String = Nothing) As String
        Dim doc As New XmlDocument
        doc.Load(configFile)
        Dim node As XmlElement = CType(doc.SelectSingleNode("/configuration/appSettings/add[@key='" & key & "']"), XmlElement)
        If value IsNot Nothing Then
            node.SetAttribute("value", value)
            doc.Save(configFile)
        End If
        Return node.GetAttribute("value")
    End Function

    ''' <summary>Starts the launcher as a user would: its exit code, the title of its one box, a line of its log.</summary>
    Private Sub StartEnds(ByVal exitCode As Integer, ByVal box As String, ByVal logLine As String)
        Dim run As New ProgramRun("UTL3AS01.exe", "")
        Assert.Equal(exitCode, run.ExitCode)
        Assert.Equal({box}, run.Boxes)
        Assert.Contains(logLine, ProgramRun.ReadLog(Path.Combine(home, "UTL", "log", "UTL3AS01.log")))
    End Sub

    <Fact>
    Public Sub StartEndsAtTheRefusedLicenceLookup()
        StartEnds(2, CommunicatorTitle, "端末個別ライセンスＩＤ取得エラー：取得件数エラー")
        Assert.True(Directory.Exists(Path.Combine(home, "RENVOFEN")))
    End Sub

    <Fact>
    Public Sub MaintenanceAtBothCentresEndsWithFour()
        StubServer.SetLifeCheck("primary", "sorry")
        StubServer.SetLifeCheck("secondary", "closed")
        StartEnds(4, Title, "システムメンテナンス中のためWEBサーバへの接続不可")
    End Sub

    <Fact>
    Public Sub NoAnswerFromEitherCentreEndsWithTwo()
        Setting("lifeCheckUrlPrimary", "http://127.0.0.1:9/LifeCheck.ashx")
        Setting("lifeCheckUrlSecondary", "http://127.0.0.1:9/LifeCheck.ashx")
        StartEnds(2, Title, "Sorry チェック：失敗")
    End Sub

    <Fact>
    Public Sub MovedCentreRunsTheSwitchProgramFirst()
        StubServer.SetLifeCheck("primary", "sorry")
        StartEnds(2, CommunicatorTitle, "接続先データセンターの切替：成功")
        Assert.Equal(Setting("defaultDomainSecondary"), Setting("defaultDomain"))
    End Sub

    ''' <summary>The id of the first window whose name starts so, once one is there (60 s at most).</summary>
    Private Shared Function Window(ByVal name As String) As String
        For i As Integer = 1 To 300
            Dim m As Match = Regex.Match(ProgramRun.Tool("xwininfo", "-root -tree"), "^ +(0x[0-9a-f]+) """ & Regex.Escape(name), RegexOptions.Multiline)
            If m.Success Then Return m.Groups(1).Value
            Threading.Thread.Sleep(200)
        Next
        Throw New Xunit.Sdk.XunitException(name & " did not open")
    End Function

    <Fact>
    Public Sub WithoutLicenceFileTheWizardOpensAndLeavingItAborts()
        File.Delete(licenceFile)
        ' The wizard reads the card companies when it opens (UTL2WC020401).
        StubServer.Insert("card_kaisha", "card_kaisha_id", "0", "card_kaishamei", "VIP")
        Using first As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(UpdateCheckTests.BinDir, "UTL3AS01.exe") & """") With {.UseShellExecute = False})
            Try
                Dim wizard As String = Window("初期登録 > ")
                ' The user leaves the wizard: Esc, and Yes to its question.
                ProgramRun.Tool("xdotool", "key --window " & wizard & " Escape")
                ' The button's window is listed before it is shown, so a click can come too early: again until the exit.
                Dim yes As String = Window("Yes""")
                For tries As Integer = 1 To 15
                    ProgramRun.Tool("xdotool", "mousemove --window " & yes & " 10 10 click 1")
                    If first.WaitForExit(2000) Then Exit For
                Next
                Assert.True(first.HasExited)
                Assert.Equal(3, first.ExitCode)
            Finally
                If Not first.HasExited Then first.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AlreadyRunningEndsWithTwo()
        ' Under Mono a program's process is named after mono, not after its assembly: a process
        ' named UTL3AS01 (TargetProcess1 of the launcher's app.config) stands for the running one.
        Dim twin As String = Path.Combine(home, "UTL3AS01")
        Directory.CreateDirectory(home)
        File.Copy("/bin/sleep", twin)
        Using running As Process = Process.Start(twin, "60")
            Try
                StartEnds(2, Title, "多重起動チェック：失敗")
            Finally
                running.Kill()
                running.WaitForExit()
            End Try
        End Using
    End Sub

End Class
