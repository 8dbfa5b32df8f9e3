Imports System.IO
Imports System.Xml
Imports UTL3PM02
Imports Xunit

''' <summary>
''' 002 UTL3PM02, the application-module updater: its start under mono (which ends at the licence
''' check), and behind the check the update window UTL3PM0201 against the stand-in server.
''' </summary>
Public Class UTL3PM02Tests
    Inherits ProgramMaintenanceTest

    ''' <summary>What Main does after the licence check: the window on the list file.</summary>
    Private Function RunWindow(ByVal entries As String, Optional ByVal onShown As Action(Of UTL3PM0201) = Nothing) As List(Of DialogCloser.Shown)
        ' The list path comes from the base class; the window reads it through TempFilePath.
        FlowControlModule.TempFilePath = list
        Return RunOnList(entries, New UTL3PM0201(), onShown)
    End Function

    <Fact>
    Public Sub StartShowsTheArgumentErrorOrEndsAtTheRefusedLicenceCheck()
        Dim noArgument As New ProgramRun("UTL3PM02.exe", "")
        ' UTL3PM02 exits with 2 where UTL3PM01 exits with 255.
        Assert.Equal(2, noArgument.ExitCode)
        Assert.Equal({"プログラムメンテナンス"}, noArgument.Boxes)

        Dim licenceId As String = "PM02" & Guid.NewGuid().ToString("N")
        ' The list names a real module, so an absent m/ folder shows that nothing was downloaded
        ' after the refusal.
        File.WriteAllText(list, PutModule("module", dir & "m/", "a.txt"))
        Dim run As New ProgramRun("UTL3PM02.exe", licenceId & " " & list)
        Assert.Equal(2, run.ExitCode)
        Assert.Contains("端末個別ライセンスIDの正当性チェック時エラー", LogOf(licenceId))
        Assert.DoesNotContain("が起動されました", LogOf(licenceId))
        Assert.False(Directory.Exists(dir & "m/"))
    End Sub

    <Fact>
    Public Sub UpdatesEachModuleOfTheList()
        ' PutModule returns a list entry "folder|id|size" (field 2 is the size). Each file is
        ' written containing its own relative name, as the reads below check.
        Dim first As String = PutModule("module", dir & "m1/", "a.txt", "sub/b.txt")
        Dim second As String = PutModule("module", dir & "m2/", "c.txt")
        Dim total As Integer = CInt(first.Split("|"c)(2)) + CInt(second.Split("|"c)(2))
        Dim label As String = ""
        ' The label is read in FormClosing, while the form's controls still exist.
        Dim boxes = RunWindow(first & "," & second, Sub(f) AddHandler f.FormClosing, Sub() label = f.LabelFilePerFile.Text)

        Assert.Empty(boxes)
        Assert.Equal(FlowControlModule.EndTypeEnum.SuccessEnd, FlowControlModule.EndTypeUTL3PM0201)
        Assert.Equal("sub/b.txt", File.ReadAllText(dir & "m1/sub/b.txt"))
        Assert.Equal("c.txt", File.ReadAllText(dir & "m2/c.txt"))
        ' Both sides use {0}, so done must equal the total. Worked example: 3000 bytes gives
        ' 3000/1024 ≈ 2.93, which rounds to "3KB / 3KB". Math.Round rounds halves to even, so 2.5
        ' gives 2.
        Assert.Equal(String.Format("{0:#,0}KB / {0:#,0}KB", Math.Round(total / 1024)), label)
    End Sub

    <Fact>
    Public Sub EscStopsBetweenModules()
        Dim first As String = PutModule("module", dir & "m1/", "a.txt")
        Dim second As String = PutModule("module", dir & "m2/", "c.txt")
        ' Esc is pressed once the window shows: the first module completes and the second folder
        ' is never created.
        Dim boxes = RunWindow(first & "," & second, AddressOf PressEsc)

        Assert.Equal("処理をキャンセルしました。", Assert.Single(boxes).Text)
        Assert.True(File.Exists(dir & "m1/a.txt"))
        Assert.False(Directory.Exists(dir & "m2/"))
        Assert.Equal(FlowControlModule.EndTypeEnum.CancelEnd, FlowControlModule.EndTypeUTL3PM0201)
    End Sub

    <Fact>
    Public Sub MissingListEntryOutsideItsFolderFailedDownloadOrThreeFailedTriesEndInAbort()
        ' A folder named a.txt blocks writing the file a.txt, so every try fails, up to the three
        ' named in the test.
        Directory.CreateDirectory(dir & "busy/a.txt/")
        ' Four cases: no list entries, a file escaping its folder with "../", an unknown module
        ' id, and the blocked write.
        Dim cases As String() = {Nothing,
                                 PutModule("module", dir & "m/", "../outside.txt"),
                                 dir & "m/|NOSUCHMODULE|10",
                                 PutModule("module", dir & "busy/", "a.txt")}
        For Each entries As String In cases
            Dim boxes = RunWindow(entries)
            Assert.Equal(FlowControlModule.EndTypeEnum.AbortEnd, FlowControlModule.EndTypeUTL3PM0201)
            ' Each case shows exactly one box, whose text begins with the program's name.
            Assert.StartsWith("プログラムメンテナンス", Assert.Single(boxes).Text)
        Next
        ' The "../" entry wrote nothing outside its folder.
        Assert.False(File.Exists(dir & "outside.txt"))
    End Sub

    <Fact>
    Public Sub VersionFileTakesTheServersTotalVersionOrIsSkippedWhenMissing()
        ' CommonApplicationData (/usr/share under Mono) & AllVersionFileDir & AllVersionFile.
        Dim versionFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CASH RADAR for SaaS", "dranolix_version.config")
        ' The existing version file is kept so the Finally can restore it.
        Dim saved As String = If(File.Exists(versionFile), File.ReadAllText(versionFile), Nothing)
        Dim version As String = "9." & Guid.NewGuid().ToString("N")
        StubServer.Insert("total_version", "total_version", version, "regist_daytime", "9999-12-31 00:00:00")
        Try
            ' The first run checks the missing case: the file must not be created.
            If saved IsNot Nothing Then File.Delete(versionFile)
            RunWindow(PutModule("module", dir & "m1/", "a.txt"))
            Assert.Equal(FlowControlModule.EndTypeEnum.SuccessEnd, FlowControlModule.EndTypeUTL3PM0201)
            Assert.False(File.Exists(versionFile))

            Directory.CreateDirectory(Path.GetDirectoryName(versionFile))
            ' A second key is included to show the update keeps other settings.
            File.WriteAllText(versionFile, "<configuration><appSettings><add key=""module"" value=""x"" /><add key=""all_version"" value=""1.0.0.0"" /></appSettings></configuration>")
            RunWindow(PutModule("module", dir & "m2/", "a.txt"))
            Assert.Equal(FlowControlModule.EndTypeEnum.SuccessEnd, FlowControlModule.EndTypeUTL3PM0201)
            Dim doc As New XmlDocument
            doc.Load(versionFile)
            ' all_version now holds the server's recent total version, and the module key is
            ' untouched.
            Assert.Equal(version, doc.SelectSingleNode("//add[@key='all_version']/@value").Value)
            Assert.Equal("x", doc.SelectSingleNode("//add[@key='module']/@value").Value)
        Finally
            StubServer.Execute("DELETE FROM total_version WHERE total_version = @v", "v", version)
            ' The file is restored, or deleted if it did not exist before.
            If saved Is Nothing Then File.Delete(versionFile) Else File.WriteAllText(versionFile, saved)
        End Try
    End Sub

End Class
