Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' Runs the built data-centre switch program (UTL3CC01.exe) under mono, as the programs that name
''' it in ExecConfigChanger do, on a copy of out/bin, and reads the copy's renvofen.config after it.
''' </summary>
Public Class ConfigChangerTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own folder and its own copy.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "UTL3CC01_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly config As String = Path.Combine(dir, "renvofen.config")

    Public Sub New()
        Directory.CreateDirectory(dir)
        ' Only the top-level files of the test's output folder are copied; the program then runs
        ' on the copy's renvofen.config rather than the shared one.
        For Each f As String In Directory.GetFiles(Path.GetDirectoryName(GetType(ConfigChangerTests).Assembly.Location))
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    Private Function Run(ByVal ParamArray args As String()) As Integer
        ' Arguments are joined with spaces and not quoted, so none may contain a space;
        ' UseShellExecute False is needed to set the environment variable below.
        Dim psi As New ProcessStartInfo("mono", String.Join(" ", {Path.Combine(dir, "UTL3CC01.exe")}.Concat(args))) With {.UseShellExecute = False}
        ' This Mono option makes file lookups ignore case and accept backslashes in paths.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>The appSettings of a config file, key to value.</summary>
    Private Shared Function Settings(ByVal file As String) As Dictionary(Of String, String)
        Dim doc As New XmlDocument
        doc.Load(file)
        ' ToDictionary throws on a duplicate key, and a missing attribute reads as an empty
        ' string.
        Return doc.SelectNodes("/configuration/appSettings/add").Cast(Of XmlElement)().ToDictionary(Function(e) e.GetAttribute("key"), Function(e) e.GetAttribute("value"))
    End Function

    ''' <summary>ExChangeKey1..ExChangeKeyCount of the program's own app.config.</summary>
    Private Function SwitchedKeys() As String()
        Dim own As Dictionary(Of String, String) = Settings(Path.Combine(dir, "UTL3CC01.exe.config"))
        ' With ExChangeKeyCount 2, this gives the values of ExChangeKey1 and ExChangeKey2.
        Return Enumerable.Range(1, CInt(own("ExChangeKeyCount"))).Select(Function(i) own("ExChangeKey" & i)).ToArray()
    End Function

    Private Sub AssertSwitched(ByVal centre As String)
        Dim values As Dictionary(Of String, String) = Settings(config)
        For Each key As String In SwitchedKeys()
            ' For a switched key such as defaultDomain and the centre Secondary, defaultDomain
            ' must now equal defaultDomainSecondary.
            Assert.Equal(values(key & centre), values(key))
        Next
    End Sub

    ''' <summary>The file's write time to the millisecond (Mono sets it back to the microsecond).</summary>
    Private Function Stamp() As Long
        ' Integer division by the 10000 ticks in a millisecond truncates the time to whole
        ' milliseconds.
        Return File.GetLastWriteTime(config).Ticks \ TimeSpan.TicksPerMillisecond
    End Function

    <Fact>
    Public Sub SwitchesEachKeyToTheCentreAndBackKeepingTheTimeStamp()
        Dim before As Long = Stamp()
        ' Without this difference, the switch to Secondary would prove nothing.
        Assert.NotEqual(Settings(config)("defaultDomainSecondary"), Settings(config)("defaultDomain"))

        Assert.Equal(0, Run("Secondary"))
        AssertSwitched("Secondary")
        Assert.Equal(before, Stamp())

        Assert.Equal(0, Run("Primary"))
        AssertSwitched("Primary")
        Assert.Equal(before, Stamp())
    End Sub

    <Fact>
    Public Sub BadOrMissingArgumentFailsAndLeavesTheFile()
        Dim before As String = File.ReadAllText(config)
        ' An unknown centre name and a missing argument each give a non-zero exit code.
        Assert.NotEqual(0, Run("Tertiary"))
        Assert.NotEqual(0, Run())
        Assert.Equal(before, File.ReadAllText(config))
    End Sub

    <Fact>
    Public Sub KeyWithoutCentreValueFailsAndLeavesTheFile()
        ' Only the last switched key loses its centre value, so an unchanged file afterwards shows
        ' that no earlier key was written either.
        Dim last As String = SwitchedKeys().Last() & "Secondary"
        Dim doc As New XmlDocument
        doc.Load(config)
        DirectCast(doc.SelectSingleNode("/configuration/appSettings/add[@key='" & last & "']"), XmlElement).SetAttribute("value", String.Empty)
        doc.Save(config)
        ' The file is read after the test's own save, so the comparison covers only what the
        ' program does.
        Dim before As String = File.ReadAllText(config)

        Assert.NotEqual(0, Run("Secondary"))
        Assert.Equal(before, File.ReadAllText(config))
    End Sub
End Class
