Imports System.IO
Imports System.Reflection
Imports UTL3PM03
Imports Xunit

''' <summary>
''' 001 UTL3PM03, the maintenance-module updater: its start under mono (which ends at the licence
''' check), and behind the check the update window UTL3PM0301 against the stand-in server.
''' </summary>
Public Class UTL3PM03Tests
    Inherits ProgramMaintenanceTest

    ''' <summary>What Main does after the licence check: the window on the list file.</summary>
    Private Function RunWindow(ByVal entries As String, Optional ByVal onShown As Action(Of UTL3PM0301) = Nothing) As List(Of DialogCloser.Shown)
        ' The list path comes from the base class; the window reads it through TempFilePath.
        FlowControlModule.TempFilePath = list
        Return RunOnList(entries, New UTL3PM0301(), onShown)
    End Function

    <Fact>
    Public Sub StartShowsTheArgumentErrorOrEndsAtTheRefusedLicenceCheck()
        Dim noArgument As New ProgramRun("UTL3PM03.exe", "")
        Assert.Equal(2, noArgument.ExitCode)
        ' Both a missing argument and one without a space exit with 2 and a single box.
        Assert.Equal({"プログラムメンテナンス更新"}, noArgument.Boxes)
        Dim noSpace As New ProgramRun("UTL3PM03.exe", "LICENCEONLY")
        Assert.Equal(2, noSpace.ExitCode)
        Assert.Equal({"プログラムメンテナンス更新"}, noSpace.Boxes)

        Dim licenceId As String = "PM03" & Guid.NewGuid().ToString("N")
        ' UTL3PM03 reads its modules from pgm_module rather than module.
        File.WriteAllText(list, PutModule("pgm_module", dir & "m/", "a.txt"))
        Dim run As New ProgramRun("UTL3PM03.exe", licenceId & " " & list)
        Assert.Equal(2, run.ExitCode)
        ' Unlike UTL3PM02, the refused start shows no box here.
        Assert.Empty(run.Boxes)
        Assert.Contains("端末個別ライセンスIDの正当性チェック時エラー", LogOf(licenceId))
        Assert.DoesNotContain("モジュールダウンロード開始", LogOf(licenceId))
        Assert.False(Directory.Exists(dir & "m/"))
    End Sub

    <Fact>
    Public Sub UpdatesEachModuleThenDeletesTheListAndStartsTheMaintenanceWithTheLicenceId()
        Dim first As String = PutModule("pgm_module", dir & "m1/", "a.txt", "sub/b.txt")
        Dim second As String = PutModule("pgm_module", dir & "m2/", "c.txt")
        Dim total As Integer = CInt(first.Split("|"c)(2)) + CInt(second.Split("|"c)(2))
        Dim label As String = ""
        ' The label is read in FormClosing, while the form's controls still exist.
        Dim boxes = RunWindow(first & "," & second, Sub(f) AddHandler f.FormClosing, Sub() label = f.LabelFilePerFile.Text)

        Assert.Empty(boxes)
        Assert.Equal(FlowControlModule.EndType.SuccessEnd, FlowControlModule.EndTypeUTL3PM0301)
        Assert.Equal("sub/b.txt", File.ReadAllText(dir & "m1/sub/b.txt"))
        Assert.Equal("c.txt", File.ReadAllText(dir & "m2/c.txt"))
        ' Both sides use {0}, so done must equal the total. Worked example: 3000 bytes rounds to
        ' "3KB / 3KB".
        Assert.Equal(String.Format("{0:#,0}KB / {0:#,0}KB", Math.Round(total / 1024)), label)

        ' Then Main deletes the list and starts UTL3PM01 with the licence ID.
        Global.UTL3PM03.My.MyProject.Computer.FileSystem.DeleteFile(list, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
        Assert.False(File.Exists(list))
        Dim licenceId As String = "PM03" & Guid.NewGuid().ToString("N")
        Dim main As Type = GetType(UTL3PM0301).Assembly.GetType("UTL3PM03.FlowControlModule")
        ProgramRun.UseStartEnvironment()
        ' The licence id is written into the private static field through reflection, so the
        ' started UTL3PM01 logs under it.
        main.GetField("_PcLicenceId", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, licenceId)
        ' ExecuteProgramMaintenance is not public, so it is invoked by reflection; True is its
        ' success result.
        Assert.True(CBool(main.GetMethod("ExecuteProgramMaintenance", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)))
        Dim until As DateTime = DateTime.Now.AddSeconds(60)
        ' The log is polled every 200 ms, for up to 60 seconds, until the 【RC】 marker appears in
        ' this licence's log.
        While Not LogOf(licenceId).Contains("【RC】") AndAlso DateTime.Now < until
            Threading.Thread.Sleep(200)
        End While
        Assert.Contains("UTL3PM01 ", LogOf(licenceId))
        ' The started UTL3PM01 got as far as beginning its update-target check.
        Assert.Contains("プログラムメンテナンス処理（更新対象判定）を開始します。", LogOf(licenceId))
    End Sub

    <Fact>
    Public Sub EscStopsBetweenModules()
        Dim first As String = PutModule("pgm_module", dir & "m1/", "a.txt")
        Dim second As String = PutModule("pgm_module", dir & "m2/", "c.txt")
        ' Esc is pressed once the window shows: m1 completes and m2 is never created.
        Dim boxes = RunWindow(first & "," & second, AddressOf PressEsc)

        Assert.Equal("処理をキャンセルしました。", Assert.Single(boxes).Text)
        Assert.True(File.Exists(dir & "m1/a.txt"))
        Assert.False(Directory.Exists(dir & "m2/"))
        Assert.Equal(FlowControlModule.EndType.CancelEnd, FlowControlModule.EndTypeUTL3PM0301)
    End Sub

    <Fact>
    Public Sub MissingListEntryOutsideItsFolderOrFailedDownloadEndsInAbort()
        ' Three cases: no list entries, a "../" escape, and an unknown module id.
        Dim cases As String() = {Nothing,
                                 PutModule("pgm_module", dir & "m/", "../outside.txt"),
                                 dir & "m/|NOSUCHMODULE|10"}
        For Each entries As String In cases
            Dim boxes = RunWindow(entries)
            Assert.Equal(FlowControlModule.EndType.AbortEnd, FlowControlModule.EndTypeUTL3PM0301)
            ' The single box carries the window's own DialogTitle.
            Assert.Equal(UTL3PM0301.DialogTitle, Assert.Single(boxes).Title)
            Assert.StartsWith("プログラムメンテナンス", boxes(0).Text)
        Next
        Assert.False(File.Exists(dir & "outside.txt"))
    End Sub

End Class
