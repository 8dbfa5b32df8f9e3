Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml
Imports UTL3AS02
Imports Xunit

' UTL3AR01: the built exe under mono, as the Start menu (/startmenu) and the
' uninstaller (/uninstall) start it. A licence file is in place; the stand-in finds no PC licence
' for it (UTL3AR010301), so each run ends at the licence check.
Public Class RecovererStartTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID in "N" form (32 hex digits) gives each test instance its own folder, so runs never
    ''' share a log, and Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "UTL3AR01_start_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The log lands under home only because the constructor points XDG_CONFIG_HOME there before
    ''' any run starts.
    ''' </summary>
    Private ReadOnly log As String = Path.Combine(home, "UTL", "log", "UTL3AR01.log")
    ''' <summary>
    ''' The parts are joined by plain concatenation, which adds no separator, so the configured
    ''' folder and file values must carry their own.
    ''' </summary>
    Private ReadOnly licence As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                         ConfigReader.getConfigStr("LicenceDir") & ConfigReader.getConfigStr("LicenceFile")
    ''' <summary>
    ''' Field initialisers run before the constructor body, so this reads the licence file before it
    ''' is overwritten; Nothing marks "no file", and Dispose then deletes the file instead of
    ''' restoring it.
    ''' </summary>
    Private ReadOnly savedLicence As String = If(File.Exists(licence), File.ReadAllText(licence), Nothing)
    ''' <summary>
    ''' If the variable was unset this is Nothing, and Dispose's SetEnvironmentVariable with Nothing
    ''' removes it again.
    ''' </summary>
    Private ReadOnly savedHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so every test starts with this licence file and
    ''' both centres open. The folder must exist first because WriteAllText creates no directories.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.GetDirectoryName(licence))
        File.WriteAllText(licence, "HASH-AR01-TRY" & vbCrLf)
        StubServer.SetLifeCheck("primary", "open")
        StubServer.SetLifeCheck("secondary", "open")
        ' Mono's ApplicationData, where the exe's log goes.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
    End Sub

    ''' <summary>
    ''' Only primary is reset here because it is the only centre a test in this class changes; the
    ''' constructor reopens both anyway.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If savedLicence Is Nothing Then File.Delete(licence) Else File.WriteAllText(licence, savedLicence)
        StubServer.SetLifeCheck("primary", "open")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", savedHome)
        If Directory.Exists(home) Then Directory.Delete(home, True)
    End Sub

    ''' <summary>The first window on the screen with this name (any depth): id, width, height.</summary>
    Private Shared Function FindWindow(ByVal name As String) As String()
        ' In xwininfo's tree each window line holds its id, its quoted name, a parenthesised class
        ' part, then WIDTHxHEIGHT. The lazy match skips the class part to reach the size. An
        ' unmatched name returns Nothing.
        Dim m As Match = Regex.Match(ProgramRun.Tool("xwininfo", "-root -tree"), "(0x[0-9a-f]+) """ & Regex.Escape(name) & """: \(.*?\)\s+(\d+)x(\d+)")
        Return If(m.Success, {m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value}, Nothing)
    End Function

    ''' <summary>
    ''' Polls every 300 ms for up to 60 s. The condition is checked once more after the loop, so a
    ''' condition that turns true right at the deadline still counts; a timeout returns False rather
    ''' than throwing.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        While Not condition() AndAlso DateTime.Now < until
            Thread.Sleep(300)
        End While
        Return condition()
    End Function

    ''' <summary>A click on the window at this distance from its bottom right corner.</summary>
    Private Shared Sub ClickFromCorner(ByVal window As String(), ByVal right As Integer, ByVal bottom As Integer)
        ' Coordinates are relative to the window: for an id with 400x300 and right 71, bottom 15,
        ' the click goes to (329, 285). A Nothing window throws here.
        Process.Start("xdotool", String.Format("mousemove --window {0} {1} {2} click 1", window(0), CInt(window(1)) - right, CInt(window(2)) - bottom)).WaitForExit()
    End Sub

    <Fact>
    Public Sub RepairShowsItsExplanationStopsAtTheRefusedLicenceAndEscYesEndsWith3()
        ' Plays the user while the exe runs on the test thread. Each failed wait just returns, so
        ' the asserts below report what went wrong; IsBackground keeps a stuck thread from holding
        ' the test process open.
        Dim user As New Thread(Sub()
                                  If Not WaitFor(Function() FindWindow("修復インストール > 説明") IsNot Nothing) Then Return
                                  Dim screen As String() = FindWindow("修復インストール > 説明")
                                  ' Finding the window does not mean its toolbar is drawn yet;
                                  ' this pause gives it time before the click.
                                  Thread.Sleep(500)
                                  ClickFromCorner(screen, 71, 15) ' 次へ (F8)
                                  ' Esc is pressed only once the log shows the F8 press was
                                  ' handled. It reuses the same window's geometry.
                                  If Not WaitFor(Function() ProgramRun.ReadLog(log).Contains("F8ボタン押下：終了")) Then Return
                                  ClickFromCorner(screen, 19, 15) ' 終了 (Esc)
                                  If Not WaitFor(Function() FindWindow("Yes") IsNot Nothing) Then Return
                                  ClickFromCorner(FindWindow("Yes"), 10, 10)
                              End Sub) With {.IsBackground = True}
        user.Start()

        Dim run As New ProgramRun("UTL3AR01.exe", "/startmenu")
        ' The join is bounded, so a thread still polling cannot stall the test; the asserts then
        ' decide the outcome.
        user.Join(10000)

        Assert.Equal(3, run.ExitCode)
        Assert.Equal({"修復インストール"}, run.Boxes)
        Dim text As String = ProgramRun.ReadLog(log)
        Assert.Contains("修復インストール説明文言取得：成功", text)
        Assert.Contains("Sorry チェック：成功", text)
        Assert.Contains("端末個別ライセンスＩＤ取得エラー：取得件数エラー", text)
        Assert.Contains("完了せずに終了", text)
        ' Shows the run stopped at the licence check, before any repair deletion began.
        Assert.DoesNotContain("プログラムメンテナンスでインストールされたファイルの削除：開始", text)
    End Sub

    <Fact>
    Public Sub UninstallSwitchesFromTheClosedLastCentreAndEndsAtTheRefusedLicenceWith0()
        ' A copy of out/bin, whose renvofen.config the switch program rewrites; last time: primary.
        Dim bin As String = Path.Combine(home, "bin")
        Directory.CreateDirectory(bin)
        For Each f As String In Directory.GetFiles(ProgramRun.BinDir)
            File.Copy(f, Path.Combine(bin, Path.GetFileName(f)))
        Next
        Dim config As New XmlDocument
        config.Load(Path.Combine(bin, "renvofen.config"))
        DirectCast(config.SelectSingleNode("//add[@key='defaultDomain']"), XmlElement).SetAttribute("value", ConfigReader.getConfigStr("defaultDomainPrimary"))
        config.Save(Path.Combine(bin, "renvofen.config"))
        StubServer.SetLifeCheck("primary", "closed")

        ' Uninstall always reports 0; the code's own status is logged.
        Assert.Equal(0, New ProgramRun(Path.Combine(bin, "UTL3AR01.exe"), "/uninstall").ExitCode)

        config.Load(Path.Combine(bin, "renvofen.config"))
        Assert.Equal(ConfigReader.getConfigStr("defaultDomainSecondary"), DirectCast(config.SelectSingleNode("//add[@key='defaultDomain']"), XmlElement).GetAttribute("value"))
        Dim text As String = ProgramRun.ReadLog(log)
        Assert.Contains("接続先データセンターの切替：成功", text)
        Assert.Contains("端末個別ライセンスＩＤ取得エラー：取得件数エラー", text)
        Assert.Contains("【終了ステータスコード：CantGetPcLicenceId】", text)
        Assert.DoesNotContain("アンインストール処理：開始", text)
        Assert.DoesNotContain("スプラッシュ画面表示時エラー", text)
    End Sub

    <Fact>
    Public Sub NoOrUnknownArgumentEndsWith5AndASecondCopyWith4()
        Assert.Equal(5, New ProgramRun("UTL3AR01.exe", "").ExitCode)
        Assert.Equal(5, New ProgramRun("UTL3AR01.exe", "/repair").ExitCode)

        ' Mono lists a program by the name of its runtime: a copy of the runtime named after the
        ' program lists both copies as "UTL3AR01", as Windows does.
        Dim runtime As String = Path.Combine(home, "UTL3AR01")
        Directory.CreateDirectory(home)
        File.Copy("/usr/bin/mono-sgen", runtime)
        Process.Start("chmod", "+x """ & runtime & """").WaitForExit()
        Using first As Process = ProgramRun.Start("UTL3AR01.exe", "/startmenu", runtime)
            Try
                Assert.True(WaitFor(Function() FindWindow("修復インストール > 説明") IsNot Nothing))
                Dim second As New ProgramRun("UTL3AR01.exe", "-StartMenu", runtime:=runtime)
                Assert.Equal(4, second.ExitCode)
                Assert.Equal({"修復インストール"}, second.Boxes)
            Finally
                first.Kill()
                first.WaitForExit()
            End Try
        End Using
        Assert.Contains("多重起動チェック：失敗", ProgramRun.ReadLog(log))
    End Sub

End Class
