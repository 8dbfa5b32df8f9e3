Imports System.IO
Imports System.Windows.Forms
Imports UTL3IG01
Imports Xunit

' UTL3IG01: F1 opens the help topic that HelpParser gives (Mono's Help.ShowHelp shows
' nothing, so only a failure would be seen: the code's box), and Esc closes each screen; closing
' Confirm removes the work files it made; Confirm dismissed, Readme closes and the program ends.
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

    <Fact>
    Public Sub EscOnConfirmClosesReadmeAndEndsTheProgram()
        SupportToolData.Prepare()
        Using workLock As IDisposable = SupportToolData.LockWorkDir(), keep As New KeepAppConfig()
            Dim readme As New Readme()
            Dim ticks As Integer = 0
            Dim ended As Boolean = True
            Dim dismissed As Boolean = False
            ' F8 as its key does it; no DoEvents after it, which would take the run's quit message.
            AddHandler readme.Shown, Sub() readme.BeginInvoke(New Action(AddressOf readme.tsbF8.PerformClick))
            Using watch As New Timer() With {.Interval = 500}
                ' Esc on Confirm once it is open; a run still going after 20 s is ended here.
                AddHandler watch.Tick,
                    Sub()
                        ticks += 1
                        Dim screen As Confirm = Application.OpenForms.OfType(Of Confirm)().FirstOrDefault()
                        If screen IsNot Nothing AndAlso screen.Visible Then
                            dismissed = True
                            SupportToolData.Press(screen, Keys.Escape)
                        End If
                        If ticks = 40 Then
                            ended = False
                            watch.Stop()
                            Application.ExitThread()
                        End If
                    End Sub
                watch.Start()
                Application.Run(readme)
            End Using
            Assert.True(dismissed)
            Assert.True(ended)
            Assert.True(readme.IsDisposed)
        End Using
    End Sub

End Class
