Imports System.IO
Imports System.Xml
Imports UTL3IG01
Imports Xunit

' UTL3IG01: the start (sorry check, centre switch, splash) of the built exe under mono,
' then Readme with the IDs that UTL3IG010001 finds for the licence file's text.
Public Class StartTests
    Implements IDisposable

    ''' <summary>Mono's ApplicationData for the exe, where its log goes.</summary>
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "UTL3IG01_start_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The log path sits under home, which the exe takes as its ApplicationData once
    ''' XDG_CONFIG_HOME points there.
    ''' </summary>
    Private ReadOnly log As String = Path.Combine(home, "UTL", "log", "common.log")
    ''' <summary>
    ''' Kept so that Dispose can put the variable back for later tests.
    ''' </summary>
    Private ReadOnly savedHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")

    Public Sub New()
        SupportToolData.Prepare()
        ' Inserts customer 9101 with code IG01K, and a pc_kanri row that ties licence ID
        ' PC-IG01-0001 to the licence text and that code; Readme shows these two IDs.
        StubServer.Insert("kokyaku", "kokyaku_id", 9101, "kokyaku_cd", "IG01K")
        StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", "PC-IG01-0001", "hash_id", SupportToolData.LicenceText, "kokyaku_cd", "IG01K")
        ' Set here so that each exe a test starts inherits it and writes its log under home.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", savedHome)
        ' Both centres are set back to open, whatever the test set them to.
        StubServer.SetLifeCheck("primary", "open")
        StubServer.SetLifeCheck("secondary", "open")
        If Directory.Exists(home) Then Directory.Delete(home, True)
    End Sub

    <Fact>
    Public Sub MaintenanceAtBothCentresShowsTheCodesMessageAndNoScreen()
        StubServer.SetLifeCheck("primary", "sorry")
        StubServer.SetLifeCheck("secondary", "closed")

        Dim run As New ProgramRun("UTL3IG01.exe", "")

        ' The box shows the message that the code logs just before it.
        Dim text As String = ProgramRun.ReadLog(log)
        ' Exactly one box is shown, and the log shows the run stopped before the start message and
        ' before the ID lookup.
        Assert.Single(run.Boxes)
        Assert.Contains("ただ今システムメンテナンス中のため、WEBサーバーに接続できません。", text)
        Assert.DoesNotContain("サポートツールの起動を開始します。", text)
        Assert.DoesNotContain("顧客ID及び端末個別ライセンスIDの取得開始", text)
    End Sub

    <Fact>
    Public Sub ClosedLastCentreSwitchesToTheOtherThenReadmeOpensUntilEsc()
        ' A copy of out/bin, whose renvofen.config the switch program rewrites.
        Dim copy As String = Path.Combine(home, "bin")
        Dim bin As String = ProgramRun.BinDir
        For Each f As String In Directory.GetFiles(bin, "*", SearchOption.AllDirectories)
            If f.Contains(Path.DirectorySeparatorChar & "xunit" & Path.DirectorySeparatorChar) Then Continue For
            ' The part of f after bin is appended to copy: with bin /x/bin and f /x/bin/a/b.dll,
            ' the file goes to copy/a/b.dll, with its folder made first.
            Directory.CreateDirectory(Path.GetDirectoryName(copy & f.Substring(bin.Length)))
            File.Copy(f, copy & f.Substring(bin.Length))
        Next
        StubServer.SetLifeCheck("primary", "closed")
        StubServer.SetLifeCheck("secondary", "open")

        Dim run As New ProgramRun(Path.Combine(copy, "UTL3IG01.exe"), "", meanwhile:=
            Sub()
                ' Once the log shows that the IDs were fetched, Escape is sent through xdotool to
                ' end the Readme screen.
                If ProgramRun.ReadLog(log).Contains("顧客ID及び端末個別ライセンスIDの取得に成功しました。") Then Process.Start("xdotool", "key Escape").WaitForExit()
            End Sub)

        Dim text As String = ProgramRun.ReadLog(log)
        Dim config As New XmlDocument
        config.Load(Path.Combine(copy, "renvofen.config"))
        ' The switch program rewrote defaultDomain in the copy to the secondary centre's address.
        Assert.Equal("http://127.0.0.1:8631/secondary", DirectCast(config.SelectSingleNode("//add[@key='defaultDomain']"), XmlElement).GetAttribute("value"))
        Assert.Contains("接続先データセンターの切替：成功", text)
        Assert.Contains("サポートツールの起動を開始します。", text)
        Assert.DoesNotContain("スプラッシュ画面表示時エラー", text)
        Assert.DoesNotContain("ERROR", text)
    End Sub

    <Fact>
    Public Sub ReadmeShowsTheIdsFoundForTheLicenceTextOrSaysTheyWereNotFound()
        Using keep As New KeepAppConfig(), readme As New Readme()
            readme.Show()
            ' With the stub rows from New, the text opens with both IDs after nine spaces.
            Assert.StartsWith("         顧客ID：9101 ／ 端末個別ライセンスID：PC-IG01-0001" & vbCrLf & vbCrLf & "         本ツールは", readme.txtInfo.Text)
        End Using

        ' This removes the pc_kanri row for the licence text, and the test then expects both IDs
        ' to read as not found, even though the customer row remains.
        StubServer.Execute("DELETE FROM pc_kanri WHERE hash_id = @hash", "hash", SupportToolData.LicenceText)
        Using keep As New KeepAppConfig(), readme As New Readme()
            readme.Show()
            Assert.StartsWith("         顧客ID：取得できませんでした。 ／ 端末個別ライセンスID：取得できませんでした。" & vbCrLf, readme.txtInfo.Text)
        End Using
    End Sub

End Class
