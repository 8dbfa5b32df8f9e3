Imports System.IO
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports UTL3AS02
Imports UTL3IG01
Imports Xunit

' UTL3IG01: F7 and F8 on the Confirm screen that Readme's F8 opens.
Public Class ConfirmTests
    Implements IDisposable

    ''' <summary>
    ''' The product name prefixes several of the work folders checked below.
    ''' </summary>
    Private ReadOnly product As String = ConfigReader.getConfigStr("Shouhinmei")
    ''' <summary>
    ''' The lock is taken in a field initializer, so it is already held when New calls Prepare, and
    ''' it stays held until Dispose.
    ''' </summary>
    Private ReadOnly workLock As IDisposable = SupportToolData.LockWorkDir()

    Public Sub New()
        SupportToolData.Prepare()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        workLock.Dispose()
    End Sub

    Private Shared Function Work(ByVal name As String) As String
        Return Path.Combine(SupportToolData.WorkDir, name)
    End Function

    <Fact>
    Public Sub F7WritesTheWorkFilesWithOnlyTheTickedOptionsThenOpensTheFolder()
        ' Resources in one Using are disposed in reverse order, so the screen closes while the
        ' closer is still answering boxes.
        Using closer As New DialogCloser(DialogResult.OK), screen As New Confirm()
            screen.Show()
            ' Lets the form finish showing before its boxes are ticked and keys are sent.
            Application.DoEvents()
            ' Only these two options are ticked, so the list for an unticked option must not be
            ' written.
            screen.chkProcs.Checked = True
            screen.chkEventLog.Checked = True
            SupportToolData.Press(screen, Keys.F7)

            Assert.Contains("Win32_OperatingSystem", File.ReadAllText(Work("OS.txt")))
            Assert.StartsWith(ChrW(&HFEFF) & "Microsoft .NET Framework インストール情報", File.ReadAllText(Work("Microsoft .NET Framework.txt")))
            Assert.Equal("<version>1.0.0.0</version>", File.ReadAllText(Work(product & "全体バージョン/dranolix_version.config")))
            Assert.Contains("UTL3IG01.exe", File.ReadAllText(Work(product & "ファイルバージョン/dranolix_detail_version.config")))
            Assert.Equal("ap log line", File.ReadAllText(Work(product & "アプリケーションログファイル/dranolix_ap_20261215.log")))
            Assert.Equal("sys log line", File.ReadAllText(Work(product & "システムログファイル/dranolix_sys_20261215.log")))
            Assert.Equal("pgm log line", File.ReadAllText(Work("プログラムメンテナンスログファイル/dranolix_pgm_20261215.log")))
            Assert.Equal("<UTL />", File.ReadAllText(Work(product & "設定/UTL.xml")))
            ' The running-process list must hold this test process's id in brackets, followed by a
            ' tab.
            Assert.Contains("[" & Process.GetCurrentProcess().Id & "]" & vbTab, File.ReadAllText(Work("現在実行中のプロセスリスト.txt")))
            Assert.False(File.Exists(Work("「アプリケーションの追加と削除」の一覧.txt")))
            ' Mono keeps no event logs: the item is there, with nothing listed.
            Assert.True(File.Exists(Work("イベントログ.txt")))
            ' The folder is opened through the shell; this machine has no file manager for it,
            ' so the code shows the error of Process.Start.
            Assert.Equal({"Cannot find the specified file"}, closer.Seen.Select(Function(s) s.Text))
        End Using
    End Sub

    <Fact>
    Public Sub F8ZipsTheWorkFilesWithTheLicencePasswordThenShowsTheMailFailure()
        Using closer As New DialogCloser(DialogResult.OK), screen As New Confirm()
            screen.Show()
            Application.DoEvents()
            SupportToolData.Press(screen, Keys.F8)

            ' MAPI32.DLL is not to be had here: the code's own failure message.
            Dim box As DialogCloser.Shown = Assert.Single(closer.Seen)
            Assert.StartsWith("メールソフトの起動に失敗しました。", box.Text)
            Assert.Contains("MAPI32.DLL", box.Text)

            ' The archive goes to the temporary folder with every entry under UTL3IG01/; nothing
            ' was ticked in this test, so the process list is absent.
            Using zip As New ZipFile(Path.Combine(Path.GetTempPath(), "UTL3IG01.zip"))
                Dim os As ZipEntry = zip.GetEntry("UTL3IG01/OS.txt")
                ' The entry is encrypted, so reading it needs the password set below.
                Assert.True(os.IsCrypted)
                Assert.NotNull(zip.GetEntry("UTL3IG01/" & product & "アプリケーションログファイル/dranolix_ap_20261215.log"))
                Assert.Null(zip.GetEntry("UTL3IG01/現在実行中のプロセスリスト.txt"))
                ' The licence text is the password; it is set before GetInputStream so that the
                ' encrypted entry decrypts to its plain text.
                zip.Password = SupportToolData.LicenceText
                Using reader As New StreamReader(zip.GetInputStream(os))
                    Assert.Contains("Win32_OperatingSystem", reader.ReadToEnd())
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub F8WithoutTheLicenceFileShowsItsErrorAndMakesNoArchive()
        ' The archive is removed first, so its absence at the end shows that this run made none.
        Dim zipFile As String = Path.Combine(Path.GetTempPath(), "UTL3IG01.zip")
        File.Delete(zipFile)
        ' Deleting the licence file from the all-users application data is what brings on the
        ' error.
        File.Delete(Path.Combine(SupportToolData.AllUsers, "Application Data", "CASH RADAR for SaaS", "dranolix_licence.txt"))
        Using closer As New DialogCloser(DialogResult.OK)
            ' The code ends the application after the error (Application.Exit), so the screen runs as
            ' the main window of a thread of its own.
            Dim run As New Threading.Thread(Sub()
                                                ' The form is created on the new thread, so it
                                                ' belongs to that thread's message loop.
                                                Dim screen As New Confirm()
                                                ' BeginInvoke defers the click until the message
                                                ' loop is running, after Shown has returned.
                                                AddHandler screen.Shown, Sub() screen.BeginInvoke(New Action(AddressOf screen.tsbF8.PerformClick))
                                                Application.Run(screen)
                                            End Sub)
            ' Windows Forms needs a single-threaded apartment.
            run.SetApartmentState(Threading.ApartmentState.STA)
            run.Start()
            ' Join returns True only if the thread ended within 30 s, that is, if the
            ' application's exit stopped its loop.
            Assert.True(run.Join(TimeSpan.FromSeconds(30)))
            ' Exactly one box is shown, and it is not the mail failure message.
            Assert.DoesNotContain("メールソフト", Assert.Single(closer.Seen).Text)
        End Using
        Assert.False(File.Exists(zipFile))
    End Sub

End Class
