Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports UTL3AS01
Imports Xunit

' UTL3AS01, behind the licence check (shared/DESIGN.md "Licence policy"): the update check
' of the program-maintenance modules (FlowControlModule.CheckUpdateModules against the stand-in's
' pgm_module rows) and the hand-over to UTL3PM03 or UTL3PM01 with the licence ID the check hands on.
Public Class UpdateCheckTests
    Implements IDisposable

    Private ReadOnly licenceId As String = "PC-AS01-" & Guid.NewGuid().ToString("N")
    Friend Shared ReadOnly BinDir As String = Path.GetDirectoryName(GetType(ApplicationStarter).Assembly.Location)
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "UTL3AS01_upd_" & Guid.NewGuid().ToString("N")) & "/"
    Private ReadOnly stamp As New DateTime(2024, 4, 1, 9, 30, 0)

    Public Sub New()
        Directory.CreateDirectory(dir)
        StubServer.Execute("DELETE FROM pgm_module")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StubServer.Execute("DELETE FROM pgm_module")
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>A pgm_module row for a file of the temp folder; returns its list entry.</summary>
    Private Function Row(ByVal fileId As String, ByVal version As String, ByVal time As DateTime) As String
        StubServer.Insert("pgm_module", "file_id", fileId, "get_file_name", fileId, "file_version", version, "file_size", 100,
                          "local_path", dir, "last_update_daytime", time.ToString("yyyy-MM-dd HH:mm:ss"))
        Return dir & "|" & fileId & "|100"
    End Function

    ''' <summary>A local file: a copy of a built dll (FileVersion 1.0.0.0) or a text file with the given time.</summary>
    Private Sub LocalFile(ByVal name As String, Optional ByVal time As DateTime = Nothing)
        If name.EndsWith(".dll") Then
            File.Copy(Path.Combine(BinDir, "UTL2LO03.dll"), dir & name)
        Else
            File.WriteAllText(dir & name, name)
            File.SetLastWriteTime(dir & name, time)
        End If
    End Sub

    <Fact>
    Public Sub StaleModulesGoToTheUpdatersListFile()
        Dim missing As String = Row("a_missing.txt", "", stamp)
        Row("b_same.dll", "1.0.0.0", stamp) : LocalFile("b_same.dll")
        Dim otherVersion As String = Row("c_other.dll", "2.0.0.0", stamp) : LocalFile("c_other.dll")
        Row("d_same.txt", "", stamp) : LocalFile("d_same.txt", stamp)
        Dim otherTime As String = Row("e_other.txt", "", stamp) : LocalFile("e_other.txt", stamp.AddMinutes(-1))

        Assert.Equal(FlowControlModule.EnumProcStatus.NeedUpdate, FlowControlModule.CheckUpdateModules())
        Assert.Equal(String.Join(",", missing, otherVersion, otherTime), File.ReadAllText(FlowControlModule.TempFileName))
        File.Delete(FlowControlModule.TempFileName)
    End Sub

    <Fact>
    Public Sub NoStaleModuleNeedsNoUpdate()
        Row("b_same.dll", "1.0.0.0", stamp) : LocalFile("b_same.dll")
        Row("d_same.txt", "", stamp) : LocalFile("d_same.txt", stamp)

        Assert.Equal(FlowControlModule.EnumProcStatus.NoNeedUpdate, FlowControlModule.CheckUpdateModules())
    End Sub

    <Fact>
    Public Sub NoServerAborts()
        Dim configFile As String = Path.Combine(BinDir, "renvofen.config")
        Dim saved As Byte() = File.ReadAllBytes(configFile)
        Try
            Dim doc As New XmlDocument
            doc.Load(configFile)
            CType(doc.SelectSingleNode("/configuration/appSettings/add[@key='defaultDomain']"), XmlElement).SetAttribute("value", "http://127.0.0.1:9/primary")
            doc.Save(configFile)

            Assert.Equal(FlowControlModule.EnumProcStatus.Abort, FlowControlModule.CheckUpdateModules())
        Finally
            File.WriteAllBytes(configFile, saved)
        End Try
    End Sub

    ''' <summary>
    ''' The launcher's private step, on an ApplicationStarter that holds the licence ID; returns the
    ''' command line of the program it started (mono, the exe, its arguments), which is then ended.
    ''' </summary>
    Private Function Started(ByVal stepName As String, ByVal program As String) As String()
        Dim savedDir As String = Environment.CurrentDirectory
        Dim savedPath As String = Environment.GetEnvironmentVariable("MONO_PATH")
        ' As Main does; the updater's path is joined with "\", so under Mono it needs MONO_PATH.
        Environment.CurrentDirectory = BinDir
        Environment.SetEnvironmentVariable("MONO_PATH", BinDir)
        Try
            Using closer As New DialogCloser(DialogResult.OK), starter As New ApplicationStarter()
                starter._PcLicenceId = licenceId
                Assert.True(CBool(GetType(ApplicationStarter).GetMethod(stepName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(starter, Nothing)))
                Assert.Empty(closer.Seen)
            End Using
            ' The child soon ends by itself at its licence check: it is looked for at once.
            For i As Integer = 1 To 500
                For Each proc As String In Directory.GetDirectories("/proc")
                    Dim cmdline As String() = {}
                    Try
                        cmdline = File.ReadAllText(proc & "/cmdline").TrimEnd(ChrW(0)).Split(ChrW(0))
                    Catch ex As Exception
                    End Try
                    If cmdline.Contains(licenceId) AndAlso cmdline.Any(Function(a) a.EndsWith(program & ".exe")) Then
                        Try
                            Process.GetProcessById(CInt(Path.GetFileName(proc))).Kill()
                        Catch ex As Exception
                        End Try
                        Return cmdline
                    End If
                Next
                Threading.Thread.Sleep(20)
            Next
            Throw New Xunit.Sdk.XunitException(program & " was not started")
        Finally
            Environment.CurrentDirectory = savedDir
            Environment.SetEnvironmentVariable("MONO_PATH", savedPath)
        End Try
    End Function

    <Fact>
    Public Sub HandOverStartsTheUpdaterWithTheListOrTheMaintenanceProgram()
        Row("a_missing.txt", "", stamp)
        Assert.Equal(FlowControlModule.EnumProcStatus.NeedUpdate, FlowControlModule.CheckUpdateModules())
        Dim updater As String() = Started("UpdateProgramMaintenanceModules", "UTL3PM03")
        Assert.Equal({licenceId, FlowControlModule.TempFileName}, updater.Skip(2).ToArray())
        File.Delete(FlowControlModule.TempFileName)

        Dim maintenance As String() = Started("ExecuteProgramMaintenance", "UTL3PM01")
        Assert.Equal({"UTL3PM01.exe", licenceId}, maintenance.Skip(1).ToArray())
    End Sub

End Class
