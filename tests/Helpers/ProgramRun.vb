Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Test helper: starts a built program of out/bin under mono (the test's DISPLAY and environment;
''' MONO_IOMAP and MONO_PATH as Start sets them) as a user would from its start, and answers each message box it shows by
''' clicking the box's OK button (found with xwininfo, clicked with xdotool). Records their titles.
''' <code>
''' Dim run As New ProgramRun("UTL3PM03.exe", "LIC list.txt")
''' Assert.Equal(2, run.ExitCode)
''' Assert.Equal({"title"}, run.Boxes)
''' </code>
''' </summary>
Public Class ProgramRun

    Public ReadOnly ExitCode As Integer
    ''' <summary>The titles of the boxes answered, in order.</summary>
    Public ReadOnly Boxes As New List(Of String)

    Public Shared ReadOnly BinDir As String = Path.GetDirectoryName(GetType(ProgramRun).Assembly.Location)

    ''' <param name="exe">A program of out/bin, or the full path of one in a copy of it.</param>
    ''' <param name="meanwhile">What a user does while it runs: called at each look at the screen.</param>
    ''' <param name="runtime">The runtime that runs it: mono, or a copy of it under another name.</param>
    Public Sub New(ByVal exe As String, ByVal args As String, Optional ByVal timeoutSeconds As Integer = 120,
                   Optional ByVal meanwhile As Action = Nothing, Optional ByVal runtime As String = "mono")
        Using p As Process = Start(exe, args, runtime)
            Dim clicked As New Dictionary(Of String, DateTime)
            Dim until As DateTime = DateTime.Now.AddSeconds(timeoutSeconds)
            While Not p.WaitForExit(300)
                If DateTime.Now > until Then p.Kill() : Throw New TimeoutException(exe & " " & args)
                For Each box As KeyValuePair(Of String, String) In OkButtons()
                    ' A click that comes before the box takes input is lost: click again while it stays.
                    If Not clicked.ContainsKey(box.Key) Then Boxes.Add(box.Value)
                    If Not clicked.ContainsKey(box.Key) OrElse DateTime.Now > clicked(box.Key).AddSeconds(1) Then
                        clicked(box.Key) = DateTime.Now
                        Tool("xdotool", "mousemove --window " & box.Key & " 10 10 click 1")
                    End If
                Next
                If meanwhile IsNot Nothing Then meanwhile()
            End While
            ExitCode = p.ExitCode
        End Using
    End Sub

    ''' <summary>Starts the program as the start commands do: MONO_IOMAP=all, MONO_PATH its folder.</summary>
    Public Shared Function Start(ByVal exe As String, ByVal args As String, Optional ByVal runtime As String = "mono") As Process
        Dim file As String = Path.Combine(BinDir, exe)
        Dim psi As New ProcessStartInfo(runtime, """" & file & """ " & args) With {.UseShellExecute = False}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("MONO_PATH") = Path.GetDirectoryName(file)
        Return Process.Start(psi)
    End Function

    ''' <summary>
    ''' Sets, for this process and the programs started from it, what the start commands set:
    ''' MONO_IOMAP=all, and MONO_PATH=out/bin, since a program that the code starts by a path joined
    ''' with "\" gets the folder above out/bin as its base under Mono and would not find its dlls.
    ''' </summary>
    Public Shared Sub UseStartEnvironment()
        Environment.SetEnvironmentVariable("MONO_IOMAP", "all")
        Environment.SetEnvironmentVariable("MONO_PATH", BinDir)
    End Sub

    ''' <summary>The OK buttons on the screen (window id) with the title of their top-level window.</summary>
    Private Shared Function OkButtons() As Dictionary(Of String, String)
        Dim found As New Dictionary(Of String, String)
        Dim title As String = ""
        For Each line As String In Tool("xwininfo", "-root -tree").Split(ControlChars.Lf)
            Dim m As Match = Regex.Match(line, "^( +)(0x[0-9a-f]+) (?:""(.*)""|\(has no name\)):")
            If Not m.Success Then Continue For
            If m.Groups(1).Length = 5 Then title = m.Groups(3).Value
            If m.Groups(3).Value = "OK" Then found(m.Groups(2).Value) = title
        Next
        Return found
    End Function

    ''' <summary>A log file as far as it is written ("" before it is made), while a program may still write it.</summary>
    Public Shared Function ReadLog(ByVal file As String) As String
        If Not IO.File.Exists(file) Then Return String.Empty
        Using reader As New StreamReader(New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>Runs a tool on the test's display and returns what it printed.</summary>
    Friend Shared Function Tool(ByVal name As String, ByVal args As String) As String
        Dim psi As New ProcessStartInfo(name, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

End Class
