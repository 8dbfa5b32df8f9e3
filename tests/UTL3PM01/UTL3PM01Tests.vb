Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports UTL3AS02
Imports UTL3PM01
Imports Xunit

''' <summary>
''' 005 UTL3PM01, the module check: its start under mono (which ends at the licence check), and
''' behind the check the module list (UTL3PM0101), the stale files (UTL3PM0102) and the hand-over
''' to the updater and the login program, against the stand-in server.
''' </summary>
Public Class UTL3PM01Tests
    Inherits ProgramMaintenanceTest

    Private Shared Function Item(ByVal localPath As String, ByVal fileId As String, ByVal size As Integer, Optional ByVal version As String = Nothing,
                                 Optional ByVal time As DateTime = Nothing) As ModuleList
        Return New ModuleList With {.LocalPath = localPath, .FileId = fileId, .FileSize = size, .FileVersion = version, .LastUpdateDaytime = time}
    End Function

    ''' <summary>The ids of the running login stand-ins (under Mono their process name is mono's).</summary>
    Private Shared Function LoginProcesses() As Integer()
        Return Process.GetProcesses().Select(Function(p) p.Id).Where(Function(id) File.Exists("/proc/" & id & "/cmdline") AndAlso File.ReadAllText("/proc/" & id & "/cmdline").Contains("Login.exe")).ToArray()
    End Function

    <Fact>
    Public Sub StartShowsTheArgumentErrorOrEndsAtTheRefusedLicenceCheck()
        ' With no argument the program exits with 255 after showing a single message box, before
        ' any licence check.
        Dim noArgument As New ProgramRun("UTL3PM01.exe", "")
        Assert.Equal(255, noArgument.ExitCode)
        Assert.Equal({"プログラムメンテナンス"}, noArgument.Boxes)

        ' A fresh id keeps LogOf to this run's lines, and the server has no row for it, so the
        ' licence check refuses.
        Dim licenceId As String = "PM01" & Guid.NewGuid().ToString("N")
        Dim run As New ProgramRun("UTL3PM01.exe", licenceId)
        Assert.Equal(255, run.ExitCode)
        Assert.Empty(run.Boxes)
        Dim log As String = LogOf(licenceId)
        Assert.Contains("端末個別ライセンスIDの正当性チェック時エラー", log)
        ' Neither the module-list fetch nor the login start appears in the log, so the run stopped
        ' at the check.
        Assert.DoesNotContain("モジュールリスト取得開始", log)
        Assert.DoesNotContain("ログイン画面起動開始", log)
    End Sub

    <Fact>
    Public Sub ModuleListComesFromTheServer()
        ' A unique file id keeps rows from other runs out of the result; the Finally deletes the
        ' row.
        Dim fileId As String = "PM01" & Guid.NewGuid().ToString("N") & ".dll"
        Dim bytes As Byte() = Zip(fileId)
        StubServer.PutModule("module", fileId, bytes, "%HOME%/pm01/", "1.2.3.4")
        ' The list is cleared so the assertions below can only see what this run fetched.
        FlowControlModule.ModuleList = Nothing
        Try
            ' RunForm returns the message boxes the form showed; an empty result means no error
            ' dialog.
            Assert.Empty(RunForm(New UTL3PM0101()))
            Assert.Equal(FlowControlModule.EndTypeEnum.SuccessEnd, FlowControlModule.EndTypeUTL3PM0101)
            Dim got As ModuleList = CType(FlowControlModule.ModuleList(fileId), ModuleList)
            Assert.Equal("1.2.3.4", got.FileVersion)
            Assert.Equal(bytes.Length, got.FileSize)
            Assert.Equal(Environment.GetEnvironmentVariable("HOME") & "/pm01/", got.LocalPath)
            ' Only a window around now is checked, since the time is set while the form runs.
            Assert.InRange(got.LastUpdateDaytime, DateTime.Now.AddMinutes(-5), DateTime.Now.AddMinutes(1))
        Finally
            StubServer.Execute("DELETE FROM module WHERE file_id = @id", "id", fileId)
        End Try
    End Sub

    <Fact>
    Public Sub LocalPathTakesEachVariableAndKeepsAnUnsetOne()
        Environment.SetEnvironmentVariable("PM01_SUB", "sub")
        ' Worked example: with HOME=/home/u, "%HOME%/%PM01_SUB%/%PM01_UNSET%/" reads back as
        ' "/home/u/sub/%PM01_UNSET%/". Set variables are replaced, and an unset one stays as
        ' written.
        Assert.Equal(Environment.GetEnvironmentVariable("HOME") & "/sub/%PM01_UNSET%/", Item("%HOME%/%PM01_SUB%/%PM01_UNSET%/", "f", 1).LocalPath)
    End Sub

    <Fact>
    Public Sub EscBeforeTheFetchCancels()
        ' Cleared so Assert.Null at the end shows the cancelled run stored no list.
        FlowControlModule.ModuleList = Nothing
        Dim form As New UTL3PM0101()
        ' Holds the worker at its start until Esc has been pressed.
        Dim started As Object = GetType(UTL3PM0101).GetField("_LockComplete", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
        ' The monitor is taken in Load, before the shown callback runs. A monitor must be released
        ' by the thread that entered it, so the Exit below has to run on the form's thread.
        AddHandler form.Load, Sub() Monitor.Enter(started)
        ' The callback presses Esc first and only then releases the monitor, so the cancel is
        ' always seen before any fetch.
        Dim boxes = RunForm(form, Sub()
                                                     PressEsc(form)
                                                     Monitor.Exit(started)
                                                 End Sub)
        Assert.Equal("処理をキャンセルしました。", Assert.Single(boxes).Text)
        Assert.Equal(FlowControlModule.EndTypeEnum.CancelEnd, FlowControlModule.EndTypeUTL3PM0101)
        Assert.Null(FlowControlModule.ModuleList)
    End Sub

    <Fact>
    Public Sub StaleFilesAreTheMissingOnesAndThoseOfAnotherVersionOrTime()
        Dim bin As String = ProgramRun.BinDir
        ' dir ends with a separator, since names are appended by plain concatenation. Copying real
        ' .dll/.exe files gives entries a genuine file version to compare.
        File.Copy(Path.Combine(bin, "UTL2LO03.dll"), dir & "same.dll")
        File.Copy(Path.Combine(bin, "Login.exe"), dir & "other.exe")
        File.WriteAllText(dir & "same.txt", "x")
        File.WriteAllText(dir & "old.txt", "x")
        ' same.txt's own write time is used, so its entry matches exactly.
        Dim written As DateTime = File.GetLastWriteTime(dir & "same.txt")
        Dim modules As New Collection
        ' The sizes 1 to 5 are markers, not real sizes. same.dll is listed with size 2 and is
        ' still kept, so size alone does not make a file stale.
        For Each m As ModuleList In {Item(dir, "missing.txt", 1),
                                     Item(dir, "same.dll", 2, FileVersionInfo.GetVersionInfo(dir & "same.dll").FileVersion),
                                     Item(dir, "other.exe", 3, "0.0.0.1"),
                                     Item(dir, "same.txt", 4, time:=written),
                                     Item(dir, "old.txt", 5, time:=File.GetLastWriteTime(dir & "old.txt").AddDays(-1))}
            ' The collection is keyed by file id.
            modules.Add(m, m.FileId)
        Next
        FlowControlModule.ModuleList = modules

        Assert.Empty(RunForm(New UTL3PM0102()))
        Assert.Equal(FlowControlModule.EndTypeEnum.SuccessEnd, FlowControlModule.EndTypeUTL3PM0102)
        Assert.Equal(dir & "|missing.txt|1," & dir & "|other.exe|3," & dir & "|old.txt|5", FlowControlModule.UTL3PM02_Args)
    End Sub

    <Fact>
    Public Sub HandOverRunsTheUpdaterOnATempListRegistersTheVersionAndStartsTheLogin()
        ProgramRun.UseStartEnvironment()
        Dim licenceId As String = "PM01" & Guid.NewGuid().ToString("N")
        Dim version As String = "8." & Guid.NewGuid().ToString("N")
        StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", licenceId)
        ' The registration time is the latest possible one, so this version is the recent total
        ' version read below.
        StubServer.Insert("total_version", "total_version", version, "regist_daytime", "9999-12-31 00:00:00")
        ' The login processes already running are noted, so only the one started by this test is
        ' killed.
        Dim logins As Integer() = LoginProcesses()
        Try
            ' Read at the start, registered at the end.
            Dim service As New ModuleListService()
            Dim recent As String = service.GetRecentTotalVersion()

            ' The list goes to a temp file, on which the updater named by the setting runs, waited for.
            Dim fs As FileIO.FileSystem = Global.UTL3PM01.My.MyProject.Computer.FileSystem
            Dim temp As String = fs.GetTempFileName()
            fs.WriteAllText(temp, PutModule("module", dir & "m/", "a.txt"), False)
            Dim updater As String = ProgramRun.BinDir & "\" & Global.UTL3PM01.My.MySettings.Default.UTL3PM01_Update_Process
            ' The updater gets the licence id and the list path as one string separated by a
            ' space.
            Using p As Process = Process.Start(updater, licenceId & " " & temp)
                p.WaitForExit()
                ' The updater's own licence check refuses.
                Assert.Equal(ProgramMaintenanceWebService.ReturnCodeEnum.AbnormalEnd, CType(p.ExitCode, ProgramMaintenanceWebService.ReturnCodeEnum))
            End Using
            ' The updater wrote log lines under this licence id even though its check refused.
            Assert.Contains("UTL3PM02 ", LogOf(licenceId))
            fs.DeleteFile(temp, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Assert.False(File.Exists(temp))

            ' A count of one is expected: the single pc_kanri row inserted above.
            Assert.Equal(1, service.UpdateTotalVersion(licenceId, recent))
            ' The registered value is the version inserted above, read back through the recent
            ' total version.
            Assert.Equal(version, StubServer.Query("SELECT total_version FROM pc_kanri WHERE pc_kobetsu_licence_id = @id", "id", licenceId).Rows(0)(0))

            ' The login program starts behind the splash.
            Using splash As New SplashForm()
                splash.Show()
                Dim main As Type = GetType(SplashForm).Assembly.GetType("UTL3PM01.FlowControlModule")
                ' ExecuteLogin is not public, so it is invoked by reflection; True is its success
                ' result.
                Assert.True(CBool(main.GetMethod("ExecuteLogin", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)))
            End Using
            ' Mono's Process.Start returns before the child's exec, so its command line comes a moment later.
            Dim started As Integer() = {}
            ' The check is retried up to 50 times, 100 ms apart, so about five seconds in all.
            For tries As Integer = 1 To 50
                started = LoginProcesses().Except(logins).ToArray()
                If started.Length > 0 Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' Single fails the test unless exactly one new login process appeared.
            Process.GetProcessById(started.Single()).Kill()
        Finally
            StubServer.Execute("DELETE FROM total_version WHERE total_version = @v", "v", version)
            StubServer.Execute("DELETE FROM pc_kanri WHERE pc_kobetsu_licence_id = @id", "id", licenceId)
        End Try
    End Sub

End Class
