Imports System.IO
Imports System.Threading
Imports UTL3AS02
Imports Xunit

' UTL3AS02: the start-up checks of the launcher and the recoverer, on the settings of
' tests/app.config (TargetProcess1 UTL3AS01, CmnAppDataDir and AppDataDir \RENVOFEN).
Public Class StartUpCheckTests

    <Fact>
    Public Sub AnotherListedProgramRunningCountsAsMultipleExecution()
        Assert.False(ProcessCheck.IsMultipleExecuted())

        ' A process named like the listed program.
        Dim dir As String = Path.Combine(Path.GetTempPath(), "as02proc_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim twin As String = Path.Combine(dir, "UTL3AS01")
        File.Copy("/bin/sleep", twin)
        Using p As Process = Process.Start(twin, "30")
            Try
                For i As Integer = 1 To 50
                    If Process.GetProcessesByName("UTL3AS01").Length > 0 Then Exit For
                    Thread.Sleep(100)
                Next
                Assert.True(ProcessCheck.IsMultipleExecuted())
            Finally
                p.Kill()
                p.WaitForExit()
                Directory.Delete(dir, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CommonFolderMustExistAndUserFolderIsCreatedOnRequest()
        ' Mono takes ApplicationData from XDG_CONFIG_HOME: a fresh folder stands for the user's.
        Dim home As String = Path.Combine(Path.GetTempPath(), "as02home_" & Guid.NewGuid().ToString("N"))
        Dim saved As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Try
            Assert.False(DirectoryCheck.IsExistsAppDataDir(False))
            Assert.False(Directory.Exists(Path.Combine(home, "RENVOFEN")))
            Assert.True(DirectoryCheck.IsExistsAppDataDir())
            Assert.True(Directory.Exists(Path.Combine(home, "RENVOFEN")))
            Assert.True(DirectoryCheck.IsExistsAppDataDir(False))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", saved)
            If Directory.Exists(home) Then Directory.Delete(home, True)
        End Try

        ' CommonApplicationData is fixed (/usr/share under Mono); the folder is made here only
        ' when the machine has none yet, and removed again.
        Dim common As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RENVOFEN")
        Dim existed As Boolean = Directory.Exists(common)
        If Not existed Then
            Assert.False(DirectoryCheck.IsExistsCommonAppDir())
            Directory.CreateDirectory(common)
        End If
        Try
            Assert.True(DirectoryCheck.IsExistsCommonAppDir())
        Finally
            If Not existed Then Directory.Delete(common)
        End Try
    End Sub

End Class
