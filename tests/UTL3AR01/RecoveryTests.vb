Imports System.Data
Imports System.IO
Imports System.Windows.Forms
Imports UTL3AR01
Imports Xunit

' UTL3AR01 on ApplicationRecoverer in this process. The licence check stays in
' force (the stand-in finds no PC licence), so the repair and uninstall work begins behind it: the
' code after the check runs with the IDs the check would hand on.
Public Class RecoveryTests

    ''' <summary>
    ''' Turns the ListBox items into strings so they can be compared as an array.
    ''' </summary>
    Private Shared Function Items(ByVal list As ListBox) As String()
        Return list.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    <Fact>
    Public Sub RepairDeletesTheListedModulesButTheExcludedAndListsWhatStays()
        ' Both are disposed even when an assert fails.
        Using data As New RecovererData(), form As New ApplicationRecoverer()
            ' Module paths are given in Windows form, relative with ".\" and "..\"; the loop below
            ' expects each of them, including those under ja, help and resources, to be gone.
            Dim dll As String = data.AddModule(".\AR01mod.dll")
            Dim ja As String = data.AddModule(".\ja\AR01mod.resources.dll")
            Dim help As String = data.AddModule("..\help\AR01.chm")
            Dim csv As String = data.AddModule("..\resources\AR01.csv")
            ' An absolute path to the program's own exe is listed as a module, yet it must
            ' survive.
            Dim kept As String = data.AddModule(Path.Combine(data.AppDir, "UTL3AR01.exe"))
            ' The locked file cannot be deleted and so must be the only entry in the failure list.
            Dim locked As String = data.Lock(data.AddModule(".\AR01locked.dll"))
            ' Neither of these two files is listed: the one with the "retired" extension must go,
            ' and user.dat must stay.
            Dim retired As String = Path.Combine(data.AppDir, "AR01old.retired")
            File.WriteAllText(retired, "")
            Dim other As String = Path.Combine(data.AppDir, "user.dat")
            File.WriteAllText(other, "")
            ' A ja folder beside the running executable; the whole folder is expected to go, not
            ' only the file in it.
            Dim uiFiles As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ja")
            Directory.CreateDirectory(uiFiles)
            File.WriteAllText(Path.Combine(uiFiles, "AR01.resources.dll"), "")
            RecovererData.Prepare(form, "startmenu")
            form.Show()
            Assert.Equal(0, form.tabApplicationRecoverer.SelectedIndex)

            ' tsbF8_Click, page 0, after GetPcLicenceId
            Dim failures As New ArrayList
            ' Repeats the F8 steps for page 0: on False, set exit code 1 and hand the failures to
            ' the form, then switch to page 1. The title and list asserts depend on the page
            ' switch, since nothing else in between sets them.
            If Not CBool(RecovererData.Invoke(form, "DeleteModules", failures)) Then
                Environment.ExitCode = 1
                RecovererData.SetField(form, "_DeleteFailureList", failures)
            End If
            form.tabApplicationRecoverer.SelectedIndex = 1

            ' Both File and Directory are checked because uiFiles is a folder.
            For Each gone As String In {dll, ja, help, csv, retired, uiFiles}
                Assert.False(File.Exists(gone) OrElse Directory.Exists(gone), gone)
            Next
            Assert.True(File.Exists(kept))
            Assert.True(File.Exists(other))
            Assert.Equal("修復インストール > 完了", form.Text)
            Assert.True(form.lbxRecoveryFailureList.Visible)
            ' The list shows the install-relative Windows path, not the local one: with an app
            ' folder named "bin", the entry is Install & "\bin\AR01locked.dll".
            Assert.Equal({data.Install & "\" & Path.GetFileName(data.AppDir) & "\AR01locked.dll"}, Items(form.lbxRecoveryFailureList))
            ' Environment.ExitCode belongs to the whole process; here it holds the 1 set when
            ' DeleteModules failed.
            Assert.Equal(1, Environment.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub RepairWithoutTheInstallFolderReportsAFailure()
        Using data As New RecovererData(), form As New ApplicationRecoverer()
            ' Without the version file DeleteModules finds no install folder and returns False.
            File.Delete(data.VersionFile)
            RecovererData.Prepare(form, "startmenu")
            Assert.False(CBool(RecovererData.Invoke(form, "DeleteModules", New ArrayList)))
        End Using
    End Sub

    ''' <summary>The uninstall screen without its Load, which holds the licence check.</summary>
    Private Class BehindLicenceCheck
        Inherits ApplicationRecoverer
        ''' <summary>
        ''' Left empty with no call to MyBase.OnLoad, so no Load handler runs, the licence check
        ''' among them.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        End Sub
    End Class

    ''' <summary>The uninstall screen shown, with the values its licence check hands on.</summary>
    Private Shared Function Uninstall(ByVal pcLicenceId As String) As ApplicationRecoverer
        ' The private fields are set by reflection to the values a passed licence check would
        ' leave.
        Dim form As New BehindLicenceCheck()
        RecovererData.Prepare(form, "uninstall")
        form.Show()
        RecovererData.SetField(form, "_LicenceFilePath", "licence.dat")
        RecovererData.SetField(form, "_HashId", "HASH-AR01")
        RecovererData.SetField(form, "_PcLicenceId", pcLicenceId)
        Return form
    End Function

    ''' <summary>The per-user and all-users data folders (AppDataDir, CmnAppDataDir), with a file each.</summary>
    Private Shared Function DataFolders() As String()
        ' Joined with "/" so the paths are valid under Unix. Each folder gets a file in conf, so
        ' only a recursive delete removes it.
        Dim folders As String() = {Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "/RENVOFEN",
                                   Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/RENVOFEN"}
        For Each folder As String In folders
            Directory.CreateDirectory(Path.Combine(folder, "conf"))
            File.WriteAllText(Path.Combine(folder, "conf", "AR01.xml"), "<AR01 />")
        Next
        Return folders
    End Function

    ''' <summary>
    ''' Rows(0) throws when no row matches; the test that deletes its row never calls this.
    ''' </summary>
    Private Shared Function PcRow(ByVal pcLicenceId As String) As DataRow
        Return StubServer.Query("SELECT * FROM pc_kanri WHERE pc_kobetsu_licence_id = @id", "id", pcLicenceId).Rows(0)
    End Function

    <Fact>
    Public Sub UninstallDeletesModulesAndDataThenSendsTheTerminalAndResetsTheLicenceAfterPage2()
        Using data As New RecovererData()
            ' Status "0" must still be there after UninstallApplication: nothing is sent until F8
            ' on page 2.
            StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", "PC-AR01-0001", "hash_id", "HASH-AR01", "pc_kanri_status", "0")
            Dim dll As String = data.AddModule(".\AR01mod.dll")
            Dim help As String = data.AddModule("..\help\AR01.chm")
            Dim locked As String = data.Lock(data.AddModule(".\AR01locked.dll"))
            Dim folders As String() = DataFolders()
            Dim form As ApplicationRecoverer = Uninstall("PC-AR01-0001")

            ' Deletes modules and data, then stops on page 2 because the locked file failed.
            RecovererData.Invoke(form, "UninstallApplication")

            Assert.False(File.Exists(dll) OrElse File.Exists(help) OrElse Directory.Exists(folders(0)) OrElse Directory.Exists(folders(1)))
            Assert.Equal(2, form.tabApplicationRecoverer.SelectedIndex)
            Assert.Equal("アンインストール > ファイル削除", form.Text)
            Assert.True(form.lbxUninstallFailureList.Visible)
            Assert.Equal({data.Install & "\" & Path.GetFileName(data.AppDir) & "\AR01locked.dll"}, Items(form.lbxUninstallFailureList))
            Assert.Equal("0", PcRow("PC-AR01-0001")("pc_kanri_status"))

            ' Continuing sends the terminal information and resets the licence, then closes the
            ' form.
            form.tsbF8.PerformClick() ' 続行

            Assert.True(form.IsDisposed)
            Dim os As String = Nothing, version As String = Nothing
            ' Called after disposal only to get the same values the form sent, so they can be
            ' compared with the row.
            form.GetOsInformation(os)
            form.GetDranolixVersionInformation(version)
            Dim row As DataRow = PcRow("PC-AR01-0001")
            ' Any text, then "/", a number followed by "MB", then "/".
            Assert.Matches("^.+/\d+MB/", os)
            Assert.Equal(os, row("os_info"))
            Assert.Equal("2.2.0.7", version)
            Assert.Equal(version, row("app_info"))
            ' After F8 the status changes from "0" to "4" and the hash ID is cleared to NULL.
            Assert.Equal("4", row("pc_kanri_status"))
            Assert.Equal(DBNull.Value, row("hash_id"))
            Assert.Equal(1, Environment.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub UninstallWhoseLicenceResetFailsShowsPage3WithItsExplanationAndF8EndsWith12()
        Using data As New RecovererData()
            ' With no row for this ID the licence reset cannot succeed, which leads to page 3.
            StubServer.Execute("DELETE FROM pc_kanri WHERE pc_kobetsu_licence_id = 'PC-AR01-GONE'")
            data.AddModule(".\AR01mod.dll")
            DataFolders()
            Dim form As ApplicationRecoverer = Uninstall("PC-AR01-GONE")

            RecovererData.Invoke(form, "UninstallApplication")

            Assert.Equal(3, form.tabApplicationRecoverer.SelectedIndex)
            Assert.Equal("アンインストール > 端末個別ライセンスＩＤリセット", form.Text)
            ' The explanation comes from a resource file one folder up from the program's
            ' assembly, in resources.
            Assert.Equal(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(ApplicationRecoverer).Assembly.Location), "..", "resources", "UTL3AR01_PcLicenceIdResetFailureExplanation.txt")),
                         form.txtResetPcLicenceIdFailed.Text)
            Assert.True(form.txtResetPcLicenceIdFailed.Visible)
            ' With Esc disabled, F8 is the only way off this page.
            Assert.False(form.tsbEsc.Enabled)

            form.tsbF8.PerformClick() ' 続行

            Assert.True(form.IsDisposed)
            Assert.Equal(12, Environment.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub F1TakesTheTopicFromHelpParserAndShowsTheCodesMessageWhenTheTopicCannotBeRead()
        ' The topic file is saved as bytes and written back in the Finally, so later tests see it
        ' unchanged.
        Dim topics As String = Path.Combine(Path.GetDirectoryName(GetType(UTL3AS02.HelpParser).Assembly.Location), "..", "resources", "help_context.csv")
        Dim saved As Byte() = File.ReadAllBytes(topics)
        ' The DialogCloser answers each message box with OK and records its title and text.
        Using form As New ApplicationRecoverer(), closer As New DialogCloser(DialogResult.OK)
            RecovererData.Prepare(form, "startmenu")
            form.Show()
            ' Picks the (String, String) overload of the non-public instance method on the base
            ' form.
            Dim getContextId As Reflection.MethodInfo = GetType(UTL2WC02.SuperForm).GetMethod("getContextId", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance, Nothing, {GetType(String), GetType(String)}, Nothing)
            Assert.Equal("2000", getContextId.Invoke(form, {"UTL3AR01", "ApplicationRecoverer"}))
            form.tsbF1.PerformClick() ' Mono's Help.ShowHelp has no viewer and shows nothing
            ' A readable topic shows no message box.
            Assert.Empty(closer.Seen)

            Try
                ' The data line starts with an unmatched double quote, so it cannot be read as
                ' three fields, and F1 then reports an error.
                File.WriteAllText(topics, "NAMESPACE,CLASS_NAME,CONTEXT_ID" & vbCrLf & """UTL3AR01,ApplicationRecoverer,2000" & vbCrLf)
                form.tsbF1.PerformClick()
            Finally
                File.WriteAllBytes(topics, saved)
            End Try
            ' Lets pending window messages run so the box has been shown and recorded; Single also
            ' proves exactly one box appeared.
            Application.DoEvents()
            Assert.Equal("修復インストール > 説明", closer.Seen.Single().Title)
            Assert.Contains("UTL_E10001", closer.Seen.Single().Text)
        End Using
    End Sub

End Class
