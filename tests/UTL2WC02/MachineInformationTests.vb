Imports System.IO
Imports UTL2WC02
Imports Xunit

' UTL2WC02: StartingCommunicator reads this machine's OS, .NET and suite versions, which
' the first registration and the launcher send to the server.
Public Class MachineInformationTests

    <Fact>
    Public Sub OsDotNetAndSuiteVersionsAreThoseOfThisMachine()
        Dim osRelease As String = File.ReadAllLines("/etc/os-release").First(Function(l) l.StartsWith("PRETTY_NAME=")).Substring(12).Trim(""""c)
        Dim memKb As Long = CLng(File.ReadAllLines("/proc/meminfo").First(Function(l) l.StartsWith("MemTotal:")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)(1))

        ' The version file: CommonApplicationData (/usr/share under Mono) + AllVersionFileDir +
        ' AllVersionFile of renvofen.config; a file the machine already has is put back afterwards.
        Dim versionFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CASH RADAR for SaaS", "dranolix_version.config")
        Dim saved As String = If(File.Exists(versionFile), File.ReadAllText(versionFile), Nothing)
        Dim madeDir As Boolean = Not Directory.Exists(Path.GetDirectoryName(versionFile))
        Directory.CreateDirectory(Path.GetDirectoryName(versionFile))
        File.WriteAllText(versionFile, "<configuration><appSettings><add key=""module"" value=""x"" /><add key=""all_version"" value=""2.5.0.11"" /></appSettings></configuration>")
        Try
            Using sc As New StartingCommunicator()
                Dim info As String = Nothing
                Assert.True(sc.GetOsInformation(info))
                Assert.StartsWith(osRelease & "/" & (memKb \ 1024) & "MB/", info)

                ' Mono has none of the .NET setup keys in its registry: the list is empty.
                Assert.True(sc.GetDotNetFrameworkInformation(info))
                Assert.Equal("", info)

                Assert.True(sc.GetDranolixVersionInformation(info))
                Assert.Equal("2.5.0.11", info)

                File.Delete(versionFile)
                Assert.False(sc.GetDranolixVersionInformation(info))
                Assert.Equal("", info)
            End Using
        Finally
            If saved IsNot Nothing Then
                File.WriteAllText(versionFile, saved)
            ElseIf madeDir Then
                Directory.Delete(Path.GetDirectoryName(versionFile), True)
            ElseIf File.Exists(versionFile) Then
                File.Delete(versionFile)
            End If
        End Try
    End Sub

End Class
