Imports System.IO
Imports System.Windows.Forms
Imports UTL3IG01
Imports Xunit

' Job 4 of UTL3IG01: F1 opens the help topic that HelpParser gives (Mono's Help.ShowHelp shows
' nothing, so only a failure would be seen: the code's box), and Esc closes each screen; closing
' Confirm removes the work files it made.
Public Class HelpAndEscTests

    <Fact>
    Public Sub F1ShowsHelpAndEscClosesOnReadmeAndConfirm()
        SupportToolData.Prepare()
        Using workLock As IDisposable = SupportToolData.LockWorkDir(), keep As New KeepAppConfig(), closer As New DialogCloser(DialogResult.OK)
            Dim readme As New Readme()
            readme.Show()
            Application.DoEvents()
            SupportToolData.Press(readme, Keys.F1)
            Assert.False(readme.IsDisposed)
            SupportToolData.Press(readme, Keys.Escape)
            Assert.True(readme.IsDisposed)

            Dim screen As New Confirm()
            screen.Show()
            Application.DoEvents()
            Assert.True(File.Exists(Path.Combine(SupportToolData.WorkDir, "OS.txt")))
            SupportToolData.Press(screen, Keys.F1)
            Assert.False(screen.IsDisposed)
            SupportToolData.Press(screen, Keys.Escape)
            Assert.True(screen.IsDisposed)
            Assert.False(File.Exists(Path.Combine(SupportToolData.WorkDir, "OS.txt")))

            Assert.Empty(closer.Seen)
        End Using
    End Sub

End Class
