Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports UTL3AR01
Imports UTL3AS02

''' <summary>
''' What an installed suite leaves for UTL3AR01: the install folder named by the version file
''' (CommonApplicationData + AllVersionFileDir + AllVersionFile, key app_install_dir), the modules
''' of table "module" (SQL UTL3AR010304) in it, and ApplicationRecoverer set up as its Main does.
''' Dispose puts back what it changed.
''' </summary>
Friend Class RecovererData
    Implements IDisposable

    Friend ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "UTL3AR01_" & Guid.NewGuid().ToString("N"))
    Friend ReadOnly Install As String = Path.Combine(Root, "inst")
    ''' <summary>The folder the code maps ".\" onto: the name of the running exe's own folder.</summary>
    Friend ReadOnly AppDir As String = Path.Combine(Install, Path.GetFileName(Path.GetDirectoryName(Application.ExecutablePath)))
    Friend ReadOnly VersionFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) &
                                            ConfigReader.getConfigStr("AllVersionFileDir") & ConfigReader.getConfigStr("AllVersionFile")
    Private ReadOnly savedVersion As String = If(File.Exists(VersionFile), File.ReadAllText(VersionFile), Nothing)
    Private ReadOnly savedHome As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
    ''' <summary>The all-users data folder (CmnAppDataDir) that uninstall deletes, kept aside meanwhile.</summary>
    Private ReadOnly common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/RENVOFEN"
    Private ReadOnly locked As New List(Of String)

    Friend Sub New()
        Directory.CreateDirectory(AppDir)
        If Directory.Exists(common) Then Directory.Move(common, common & ".AR01")
        Directory.CreateDirectory(Path.GetDirectoryName(VersionFile))
        File.WriteAllText(VersionFile, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
                          "<configuration><appSettings><add key=""app_install_dir"" value=""" & Install & """ />" &
                          "<add key=""all_version"" value=""2.2.0.7"" /></appSettings></configuration>")
        ' Mono's ApplicationData: the per-user data folder and the log.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Root, "home"))
        StubServer.Execute("DELETE FROM module WHERE file_id LIKE 'AR01%'")
        Environment.ExitCode = Int32.MinValue
    End Sub

    ''' <summary>A module installed at its target_file (".\x", ".\ja\x", "..\help\x" or a full path).</summary>
    Friend Function AddModule(ByVal targetFile As String) As String
        Dim local As String = targetFile.Replace("..\", Install & "\").Replace(".\", AppDir & "\").Replace("\", "/")
        Directory.CreateDirectory(Path.GetDirectoryName(local))
        File.WriteAllText(local, targetFile)
        StubServer.Insert("module", "file_id", "AR01" & targetFile, "get_file_name", Path.GetFileName(local), "target_file", targetFile)
        Return local
    End Function

    ''' <summary>A file that nobody can delete (immutable), made deletable again by Dispose.</summary>
    Friend Function Lock(ByVal file As String) As String
        Process.Start("chattr", "+i """ & file & """").WaitForExit()
        locked.Add(file)
        Return file
    End Function

    ''' <summary>The form as Main sets it up for a mode ("startmenu" or "uninstall").</summary>
    Friend Shared Sub Prepare(ByVal form As ApplicationRecoverer, ByVal mode As String)
        Dim info As Hashtable = DirectCast(Field(form, "_ActiveKanriInfo"), Hashtable)
        info("com_licenceId") = "未取得"
        info("user_kanriUserId") = "未ログイン"
        info("user_kokyakuCd") = "未ログイン"
        info("kaisha_kokyakuCd") = String.Empty
        info("kaisha_siteaddress") = String.Empty
        info("active_appId") = "UTL3AR01"
        SetField(form, "_OperationMode", mode)
    End Sub

    Friend Shared Function Field(ByVal form As ApplicationRecoverer, ByVal name As String) As Object
        Return GetType(ApplicationRecoverer).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Friend Shared Sub SetField(ByVal form As ApplicationRecoverer, ByVal name As String, ByVal value As Object)
        GetType(ApplicationRecoverer).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, value)
    End Sub

    Friend Shared Function Invoke(ByVal form As ApplicationRecoverer, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return GetType(ApplicationRecoverer).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, args)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each file As String In locked
            Process.Start("chattr", "-i """ & file & """").WaitForExit()
        Next
        If Directory.Exists(common & ".AR01") Then
            If Directory.Exists(common) Then Directory.Delete(common, True)
            Directory.Move(common & ".AR01", common)
        End If
        If savedVersion Is Nothing Then File.Delete(VersionFile) Else File.WriteAllText(VersionFile, savedVersion)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", savedHome)
        StubServer.Execute("DELETE FROM module WHERE file_id LIKE 'AR01%'")
        If Directory.Exists(Root) Then Directory.Delete(Root, True)
        Environment.ExitCode = 0
    End Sub

End Class
