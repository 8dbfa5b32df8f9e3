Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' The folders the support tool reads, as an installed product leaves them: %APPDATA% (settings,
''' logs, the file version list) and %ALLUSERSPROFILE%\Application Data (licence file, total
''' version). Utils.Pathes reads both variables once per process, so every UTL3IG01 test uses this
''' one root, and the exe runs get the same values.
''' </summary>
Friend Module SupportToolData

    ''' <summary>The licence file holds "IG01HASH" and "0001 "; the code joins the lines and trims.</summary>
    Friend Const LicenceText As String = "IG01HASH0001"
    Friend ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "UTL3IG01_data")
    Friend ReadOnly AppData As String = Path.Combine(Root, "appdata")
    Friend ReadOnly AllUsers As String = Path.Combine(Root, "allusers")
    Friend ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "UTL3IG01")

    Friend Sub Prepare()
        Dim common As String = Path.Combine(AllUsers, "Application Data", "CASH RADAR for SaaS")
        Dim product As String = Path.Combine(AppData, "CASH RADAR for SaaS")
        Write(Path.Combine(common, "dranolix_licence.txt"), "IG01HASH" & vbCrLf & "0001 " & vbCrLf)
        Write(Path.Combine(common, "dranolix_version.config"), "<version>1.0.0.0</version>")
        For Each kind As String In {"ap", "sys", "pgm"}
            Write(Path.Combine(product, "log", "dranolix_" & kind & "_20261215.log"), kind & " log line")
        Next
        Write(Path.Combine(product, "conf", "UTL.xml"), "<UTL />")
        Environment.SetEnvironmentVariable("APPDATA", AppData)
        Environment.SetEnvironmentVariable("ALLUSERSPROFILE", AllUsers)
    End Sub

    ''' <summary>
    ''' The work folder and zip have fixed names in the temp folder (Utils.Pathes), so test runs side
    ''' by side on one machine would share them: a test that uses them holds this lock file.
    ''' </summary>
    Friend Function LockWorkDir() As IDisposable
        Dim lockFile As String = WorkDir & ".lock"
        Do
            If IO.File.Exists(lockFile) AndAlso IO.File.GetLastWriteTime(lockFile) < DateTime.Now.AddMinutes(-2) Then IO.File.Delete(lockFile)
            Try
                Return New FileStream(lockFile, FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose)
            Catch ex As IOException
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Function

    Private Sub Write(ByVal file As String, ByVal text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, text)
    End Sub

    ''' <summary>A key pressed on a screen, through the screen's own ProcessCmdKey.</summary>
    Friend Sub Press(ByVal screen As Form, ByVal key As Keys)
        Dim msg As New Message()
        GetType(Form).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(screen, New Object() {msg, key})
        Application.DoEvents()
    End Sub

End Module

''' <summary>
''' Mono's System.Web.Services, when the first SOAP proxy is made (Readme's query makes one), puts
''' the web configuration system in place of the application's, after which
''' ConfigurationManager.AppSettings of this test process reads nothing. This puts the test
''' process's own back at the end of a test that shows Readme, for the tests that follow.
''' </summary>
Friend Class KeepAppConfig
    Implements IDisposable

    Private Shared ReadOnly configSystem As FieldInfo = GetType(ConfigurationManager).GetField("configSystem", BindingFlags.Static Or BindingFlags.NonPublic)
    Private ReadOnly saved As Object = configSystem.GetValue(Nothing)

    Public Sub Dispose() Implements IDisposable.Dispose
        configSystem.SetValue(Nothing, saved)
    End Sub

End Class
