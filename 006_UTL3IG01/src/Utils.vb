' Collects environment and product diagnostics into a temporary work folder, packs them into a
' password-protected zip and opens a mail window with the zip attached. It also provides shared
' helpers for error dialogs, logging, help, app settings, a splash screen and launching a
' connection-switch program. mailWorkZip drives the main path: getWorkZipPwd reads the password,
' then createWorkZip calls createWorkFiles, which clears stale items with initWorkFiles and runs
' each WorkFile writer before the folder is zipped. The writer methods are bound to WorkFile items
' through the two private delegate types.
Option Strict On
Option Explicit On
Option Infer On

Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Management
Imports Microsoft.Win32

Public MustInherit Class Utils

    ''' <summary>
    ''' A writer of this type fills one text file; WorkFile opens and closes the writer around the
    ''' call.
    ''' </summary>
    Private Delegate Sub WriteWorkFile(ByVal out As TextWriter)
    ''' <summary>
    ''' A writer of this type receives an already created folder and copies files into it.
    ''' </summary>
    Private Delegate Sub WriteWorkDir(ByVal dir As DirectoryInfo)


#Region "変数"

    ''' <summary>
    ''' スプラッシュ表示中か
    ''' </summary>
    Private Shared _IsSplashShowing As Boolean = False

#End Region


#Region "中のバージョン(レジストリキー取得)"

    ''' <summary>
    ''' .NET Framework のインストールに関するレジストリキー：インストールパス(1.0系)
    ''' </summary>
    Private Const REG_DOTNET_SETUP_10 As String = "SOFTWARE\Microsoft\NET Framework Setup\Full\v1.0.3705\1041\Microsoft .NET Framework Full v1.0.3705 (1041)"

    ''' <summary>
    ''' .NET Framework のインストールに関するレジストリキー："Install"(1.0系)
    ''' </summary>
    Private Const REG_DOTNET_INSTALL_10 As String = "Install"

    ''' <summary>
    ''' .NET Framework のインストールに関するレジストリキー："Version"(1.0系)
    ''' </summary>
    Private Const REG_DOTNET_VERSION_10 As String = "Version"

    ''' <summary>
    ''' .NET Framework のインストールに関するレジストリキー："SP"(1.0系)
    ''' </summary>
    Private Const REG_DOTNET_SP_10 As String = "SP"

    ''' <summary>
    ''' .NET Framework 1.0にインストールされているService Packを判定するキー(1.0系)
    ''' </summary>
    Private Const REG_DOTNET_SP_10_A As String = "SOFTWARE\Microsoft\Active Setup\Installed Components\{78705f0d-e8db-4b2d-8193-982bdda15ecd}" 'SP1?
    Private Const REG_DOTNET_SP_10_B As String = "SOFTWARE\Microsoft\Active Setup\Installed Components\{FDC11A6F-17D1-48f9-9EA3-9051954BAA24}" 'SP2?

    '.NET Framework 1.1 SP1までのバージョン
    Private Const REG_DOTNET_SETUP As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"
    Private Const REG_DOTNET_INSTALL As String = "Install"
    Private Const REG_DOTNET_VERSION As String = "Version"
    Private Const REG_DOTNET_SP As String = "SP"

    '.NET Framework 4以降のレジストリキー
    Private Const REG_DOTNET_SETUP_V4_CLIENT As String = "v4\Client"
    ''' <summary>
    ''' Joined to REG_DOTNET_SETUP with a backslash to form the v4 key paths read at the end of
    ''' writeDotNET.
    ''' </summary>
    Private Const REG_DOTNET_SETUP_V4_FULL As String = "v4\Full"
    ''' <summary>
    ''' Install must read "1" for a v4 line to be written; Release is written as it is, or as なし
    ''' when it is absent.
    ''' </summary>
    Private Const REG_DOTNET_V4_INSTALL As String = "Install"
    Private Const REG_DOTNET_V4_VERSION As String = "Version"
    Private Const REG_DOTNET_V4_RELEASE As String = "Release"

#End Region

    ''' <summary>
    ''' Never instantiated directly: Utils is MustInherit and every member is Shared.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Logs the message as an error first, then shows it in a modal box titled with the Shouhinmei
    ''' setting plus " サポートツール".
    ''' </summary>
    Public Shared Function showError(ByVal msg As String) As DialogResult
        Utils.LogError(msg)
        Return MessageBox.Show(msg, ConfigReader.getConfigStr("Shouhinmei") & " サポートツール", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Function

    Public Shared Function showError(ByVal ex As Exception) As DialogResult
        Return showError(ex.Message)
    End Function

    ''' <summary>
    ''' Application.Exit only asks the message loops to end and then returns, so the caller's code
    ''' after this call still runs; createWorkZip relies on that to remove its partial zip.
    ''' </summary>
    Public Shared Function showErrorAndExit(ByVal msg As String) As DialogResult
        Dim ret = showError(msg)
        Application.Exit()
        Return ret
    End Function

    Public Shared Function showErrorAndExit(ByVal ex As Exception) As DialogResult
        Return showErrorAndExit(ex.Message)
    End Function

    ''' <summary>
    ''' Makes the first element absolute against the current directory, then appends the rest with
    ''' Path.Combine, so a later rooted element replaces everything before it. Example: ("C:\Temp",
    ''' "a", "b.txt") gives "C:\Temp\a\b.txt"; with no arguments the current directory is returned.
    ''' </summary>
    Private Shared Function combinePath(ByVal ParamArray pathes As String()) As String
        If pathes.Length = 0 Then
            Return Environment.CurrentDirectory
        End If

        ' A Nothing first element, such as a missing environment variable, makes GetFullPath
        ' throw.
        Dim ret As String = Path.GetFullPath(pathes(0))
        If pathes.Length > 1 Then
            For i As Integer = 1 To pathes.Length - 1
                ret = Path.Combine(ret, pathes(i))
            Next
        End If

        Return ret
    End Function

    Public Shared Sub exploreWorkDir()
        ' Starting a folder path opens it with the shell's default handler.
        System.Diagnostics.Process.Start(Pathes.WorkDir.FullName)
    End Sub

    ''' <summary>
    ''' Prepares the work folder: removes the previous zip, makes sure the folder exists and deletes
    ''' each item written before minTime or marked ignore. Items written after minTime are kept, so
    ''' WorkFile.create skips them. Any failure shows the error and asks the application to exit.
    ''' </summary>
    Private Shared Sub initWorkFiles(ByVal minTime As Date)
        Try

            ' Refresh is needed because these shared FileInfo objects cache Exists from an earlier
            ' check.
            Pathes.WorkZip.Refresh()
            If Pathes.WorkZip.Exists Then
                Pathes.WorkZip.Delete()
            End If

            Pathes.WorkDir.Refresh()
            If Not Pathes.WorkDir.Exists Then
                Pathes.WorkDir.Create()
            End If

            Dim file As FileSystemInfo
            For Each wf As WorkFile In WorkFile.instances
                file = wf.file

                file.Refresh()
                If file.Exists Then
                    ' Example: with minTime at a process start of 10:00, an OS.txt written at
                    ' 09:30 by an earlier run is deleted, while one written at 10:05 is kept.
                    If file.LastWriteTime < minTime OrElse wf.ignore Then
                        If GetType(DirectoryInfo).IsAssignableFrom(file.GetType) Then
                            ' DirectoryInfo.Delete() without recursion needs an empty folder, so
                            ' the files directly inside are removed first; nested folders are not
                            ' walked.
                            For Each fi As FileInfo In DirectCast(file, DirectoryInfo).GetFiles
                                fi.Delete()
                            Next
                        End If
                        file.Delete()
                    End If
                End If
            Next

        Catch ex As Exception
            Utils.showErrorAndExit(ex)
        End Try
    End Sub

    Public Shared Sub initWorkFiles()
        ' Items written since this process started count as current, so repeated calls in one
        ' session reuse them instead of gathering them again.
        initWorkFiles(Process.GetCurrentProcess.StartTime)
    End Sub

    ''' <summary>
    ''' Does the same cleanup as initWorkFiles but with the current time as the cutoff, so every
    ''' existing item is removed; failures are only shown, and the application does not exit.
    ''' </summary>
    Public Shared Sub deleteWorkFiles()
        Try

            Pathes.WorkZip.Refresh()
            If Pathes.WorkZip.Exists Then
                Pathes.WorkZip.Delete()
            End If

            Pathes.WorkDir.Refresh()
            If Not Pathes.WorkDir.Exists Then
                Pathes.WorkDir.Create()
            End If

            Dim file As FileSystemInfo
            For Each wf As WorkFile In WorkFile.instances
                file = wf.file

                file.Refresh()
                If file.Exists Then
                    If file.LastWriteTime < Date.Now OrElse wf.ignore Then
                        If GetType(DirectoryInfo).IsAssignableFrom(file.GetType) Then
                            For Each fi As FileInfo In DirectCast(file, DirectoryInfo).GetFiles
                                fi.Delete()
                            Next
                        End If
                        file.Delete()
                    End If
                End If
            Next

        Catch ex As Exception
            Utils.showError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters: cleanup runs first so that stale items do not block create(), which only
    ''' writes what is missing.
    ''' </summary>
    Public Shared Sub createWorkFiles()
        initWorkFiles()
        For Each wf As WorkFile In WorkFile.instances
            wf.create()
        Next
    End Sub

    ''' <summary>
    ''' Joins all lines of the license file with no separator and trims the result, e.g. lines "AB"
    ''' and "CD " give "ABCD". On a read error the message is shown, and exit is requested when
    ''' IsOnErrorExit is True. The method still returns whatever was read before the error, which
    ''' may be empty.
    ''' </summary>
    Public Shared Function getWorkZipPwd(Optional ByVal IsOnErrorExit As Boolean = True) As String
        Dim sb As New StringBuilder
        Try
            ' ソフトウェア資格管理台帳ファイルから暗号化キーを取得する
            Using sr As New StreamReader(Utils.combinePath(Utils.Pathes.AllUserAppDataPath,
                                                           My.Settings.license_dir,
                                                           My.Settings.license_file))
                Try
                Do
                    Dim line As String = sr.ReadLine
                    If line Is Nothing Then
                        Exit Do
                    Else
                        sb.Append(line)
                    End If
                Loop
                Finally
                    sr.Close()
                End Try
            End Using

        Catch ex As Exception
            If IsOnErrorExit Then
                Utils.showErrorAndExit(ex)
            End If
        End Try

        ' Trim removes only leading and trailing whitespace; spaces inside or between lines are
        ' kept.
        Return sb.ToString.Trim
    End Function

    ''' <summary>
    ''' Rebuilds every work item, then writes the items into a new zip at Pathes.WorkZip, encrypted
    ''' with pwd. Entries are stored under the work folder's own name, so the archive has one
    ''' top-level folder holding the text files and item folders.
    ''' </summary>
    Private Shared Sub createWorkZip(ByVal pwd As String)
        createWorkFiles()

        Dim zip As ICSharpCode.SharpZipLib.Zip.ZipFile = Nothing
        Try
            ' Create starts a new archive at this path; initWorkFiles, run through
            ' createWorkFiles, has already removed any previous zip.
            zip = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(Pathes.WorkZip.FullName)
            zip.BeginUpdate()
            ' The password is set before any entry is added, so every entry in this update uses
            ' it.
            zip.Password = pwd
            zip.AddDirectory(Pathes.WorkDir.Name)

            Dim file As FileSystemInfo
            Dim name As String
            For Each wf As WorkFile In WorkFile.instances
                file = wf.file
                file.Refresh()
                ' Items that are missing, for example because a writer produced nothing, or that
                ' are marked ignore are left out of the archive.
                If file.Exists AndAlso Not wf.ignore Then
                    ' Example: the OS item's file OS.txt is stored as "UTL3IG01\OS.txt".
                    name = Pathes.WorkDir.Name & Path.DirectorySeparatorChar & file.Name

                    If GetType(FileInfo).IsAssignableFrom(file.GetType) Then
                        zip.Add(file.FullName, name)

                    ElseIf GetType(DirectoryInfo).IsAssignableFrom(file.GetType) Then
                        zip.AddDirectory(name)

                        ' Only files directly inside an item folder are added; subfolders inside
                        ' it are not.
                        For Each fi As FileInfo In DirectCast(file, DirectoryInfo).GetFiles
                            zip.Add(fi.FullName, name & Path.DirectorySeparatorChar & fi.Name)
                        Next
                    End If
                End If
            Next
            ' Nothing is written to disk until CommitUpdate.
            zip.CommitUpdate()

        Catch ex As Exception
            ' showErrorAndExit returns, so the cleanup below still runs.
            Utils.showErrorAndExit("ファイル圧縮処理に失敗しました。" & vbNewLine _
                                   & "【エラー情報】" & ex.Message)
            If zip IsNot Nothing Then
                zip.Close()
                ' Set to Nothing so that the Finally block does not close the archive a second
                ' time.
                zip = Nothing
            End If
            ' Removing the partial zip makes mailWorkZip's Exists check stop before any mail is
            ' composed.
            Pathes.WorkZip.Refresh()
            If Pathes.WorkZip.Exists Then
                Pathes.WorkZip.Delete()
            End If
        Finally
            If zip IsNot Nothing Then
                zip.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the zip and opens the user's mail program with it attached, owned by the given window
    ''' handle. Returns quietly when no password could be read or when no zip was created; a MAPI
    ''' failure is shown as a dialog.
    ''' </summary>
    Public Shared Sub mailWorkZip(ByVal handle As IntPtr)
        Dim pwd As String = getWorkZipPwd()
        ' An empty password stops here, before anything is gathered.
        If pwd = String.Empty Then
            Return
        End If
        createWorkZip(pwd)
        ' Refresh is needed because createWorkZip may have created or deleted the file since the
        ' cached state was read.
        Pathes.WorkZip.Refresh()
        If Not Pathes.WorkZip.Exists Then
            Return
        End If

        Dim sess As IntPtr = IntPtr.Zero
        Try
            ' A silent logon is tried first. AndAlso runs the second call, with the logon UI, only
            ' when the first returns nonzero, and the code throws only when both fail.
            If Mapi.MAPILogon(handle, vbNullString, vbNullString, 0, 0, sess) <> 0 _
            AndAlso Mapi.MAPILogon(handle, vbNullString, vbNullString, Mapi.MapiLogonUI, 0, sess) <> 0 Then
                Throw New InvalidOperationException
            End If

            Dim mail As New Mapi.MapiMessage
            Try
                mail.subject = My.Settings.MailSubject
                ' {0} in the MailBody setting is replaced by the zip password, so the mail text
                ' carries it.
                mail.noteText = String.Format(My.Settings.MailBody, pwd)

                Dim orig As New Mapi.MapiRecipDesc
                orig.recipClass = Mapi.MapiORIG
                ' Each pointer field gets its own HGlobal block holding a marshaled copy;
                ' fDeleteOld is False because the block is new and holds nothing to free.
                mail.originator = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Mapi.MapiRecipDesc)))
                Marshal.StructureToPtr(orig, mail.originator, False)

                mail.recips = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Mapi.MapiRecipDesc)))
                ' Only a display name from settings is given for the single To recipient; the
                ' address is left empty.
                Marshal.StructureToPtr(New Mapi.MapiRecipDesc With {.recipClass = Mapi.MapiTO,
                                                                   .name = My.Settings.MailTo,
                                                                   .address = Nothing}, mail.recips, False)
                mail.recipCount = 1

                ' The attachment is described by its full path and its plain file name; fileCount
                ' must match this single block.
                mail.files = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(Mapi.MapiFileDesc)))
                Marshal.StructureToPtr(New Mapi.MapiFileDesc() With {.position = -1,
                                                                    .name = System.IO.Path.GetFileName(Pathes.WorkZip.Name),
                                                                    .path = Pathes.WorkZip.FullName}, mail.files, False)
                mail.fileCount = 1

                ' MapiDialog shows the message to the user, who sends or cancels it. Nothing is
                ' sent without that window.
                ' A return of 1 means the user cancelled the window.
                Dim rc = Mapi.MAPISendMail(sess, handle, mail, Mapi.MapiDialog, 0)
                ' Zero means success and 1 is the cancel case noted above; any other code goes to
                ' the Catch block and is shown as a mail-program error.
                If rc <> 0 AndAlso rc <> 1 Then
                    Throw New InvalidOperationException
                End If
            Finally
                ' DestroyStructure frees the unmanaged strings that StructureToPtr allocated
                ' inside each block before the block itself is released; this runs whether or not
                ' the send succeeded.
                If mail.originator <> IntPtr.Zero Then
                    Marshal.DestroyStructure(mail.originator, GetType(Mapi.MapiRecipDesc))
                    Marshal.FreeHGlobal(mail.originator)
                End If
                If mail.recips <> IntPtr.Zero Then
                    Marshal.DestroyStructure(mail.recips, GetType(Mapi.MapiRecipDesc))
                    Marshal.FreeHGlobal(mail.recips)
                End If
                If mail.files <> IntPtr.Zero Then
                    Marshal.DestroyStructure(mail.files, GetType(Mapi.MapiFileDesc))
                    Marshal.FreeHGlobal(mail.files)
                End If
            End Try

        Catch ex As Exception
            Utils.showError("メールソフトの起動に失敗しました。メールソフトの設定をご確認の上、再度実行してください。" & vbNewLine _
                            & "【エラー情報】" & ex.Message)
        Finally
            ' Logs off only when a session handle was obtained; sess stays zero when both logons
            ' failed.
            If sess <> IntPtr.Zero Then
                Mapi.MAPILogoff(sess, handle, 0, 0)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes each WMI class in turn; writeManagementCls silently skips a class that cannot be
    ''' read, so the file may hold only some of the sections.
    ''' </summary>
    Private Shared Sub writeOS(ByVal [out] As TextWriter)
        [out].WriteLine("OS情報")
        writeManagementCls([out], "Win32_OperatingSystem")
        writeManagementCls([out], "Win32_PhysicalMemory")
        writeManagementCls([out], "Win32_Processor")
        writeManagementCls([out], "Win32_LogicalDisk")
        writeManagementCls([out], "Win32_ComputerSystem")
    End Sub

    ''' <summary>
    ''' Writes one line for each .NET Framework found by four registry checks: the 1.0 setup key,
    ''' each subkey under NDP, then the v4 Client and v4 Full keys. An exception in any check is
    ''' rethrown, and WorkFile.create then reports the item and exits.
    ''' </summary>
    Private Shared Sub writeDotNET(ByVal [out] As TextWriter)
        ' Microsoft .NET Framework setting have been acquired
        [out].WriteLine("Microsoft .NET Framework インストール情報")
        writeSeparatorLine([out])

        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim RegKey2 As Microsoft.Win32.RegistryKey
        Dim SubKeyNames() As String
        Dim strVer As String = String.Empty
        Dim strOut As String = String.Empty

        '.NET Framework 1.0 のSP 取得判定
        Try
            ' The two Active Setup keys are tried in this order, and only the first one with a
            ' non-empty Version is written.
            SubKeyNames = New String() {REG_DOTNET_SP_10_A, REG_DOTNET_SP_10_B}
            RegKey = Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP_10, False)
            If RegKey Is Nothing Then
                ' Exit Try jumps past End Try after running Finally, so the next check still runs.
                Exit Try
            End If
            'Install 1.0?
            strVer = RegKey.GetValue(REG_DOTNET_INSTALL_10, String.Empty).ToString()
            RegKey.Close()
            ' The service-pack keys are looked at only when the 1.0 setup key says Install is "1".
            If strVer <> "1" Then
                Exit Try
            End If
            For Each strKeyName As String In SubKeyNames
                RegKey = Registry.LocalMachine.OpenSubKey(strKeyName, False)
                If Not RegKey Is Nothing Then
                    strVer = RegKey.GetValue(REG_DOTNET_VERSION_10, String.Empty).ToString()
                    RegKey.Close()
                    If strVer <> String.Empty Then
                        ' Assumes the value ends in a separator and one digit. Example:
                        ' "1.0.3705.0" ends in 0, so the last two characters are dropped, giving
                        ' "1.0.3705"; "1.0.3705.2" gives "1.0.3705SP2".
                        If Right(strVer, 1) = "0" Then
                            strVer = strVer.Substring(0, strVer.Length - 2)
                        Else
                            strVer = String.Format("{0}{1}{2}", strVer.Substring(0, strVer.Length - 2), "SP", Right(strVer, 1))
                        End If
                        strOut = String.Format(".NET Framework {0}", strVer)
                        [out].WriteLine(strOut)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Throw ex
        Finally
            ' strOut is cleared so that the next check starts from an empty line.
            strOut = String.Empty
        End Try

        'V1 実行環境
        Try
            RegKey = Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP, False)
            If RegKey Is Nothing Then
                Exit Try
            End If
            SubKeyNames = RegKey.GetSubKeyNames
            RegKey.Close()
            If SubKeyNames.Count <= 0 Then
                Exit Try
            End If
            For Each strKeyName As String In SubKeyNames
                strOut = String.Empty
                ' REG_DOTNET_SETUP already ends with a backslash, so the subkey name is appended
                ' directly.
                RegKey2 = Registry.LocalMachine.OpenSubKey(String.Format("{0}{1}", REG_DOTNET_SETUP, strKeyName), False)

                If Not RegKey2 Is Nothing Then
                    strVer = RegKey2.GetValue(REG_DOTNET_INSTALL, String.Empty).ToString()
                    ' A subkey whose Install value is not "1" writes nothing; GetValue falls back
                    ' to an empty string when the value is absent.
                    If strVer = "1" Then
                        strVer = RegKey2.GetValue(REG_DOTNET_VERSION, String.Empty).ToString()
                        ' A missing or "0" Version falls back to the subkey name, e.g. a subkey
                        ' "v2.0.50727" with no Version writes ".NET Framework v2.0.50727".
                        If strVer = "0" OrElse strVer = String.Empty Then
                            strVer = strKeyName
                        End If
                        strOut = String.Format(".NET Framework {0}", strVer)

                        strVer = RegKey2.GetValue(REG_DOTNET_SP, String.Empty).ToString()
                        If strVer = "0" OrElse strVer = String.Empty Then
                            strVer = String.Empty
                        Else
                            ' Example: an SP value of "2" appends " SP2"; a missing or "0" SP
                            ' appends nothing.
                            strVer = String.Format(" {0}{1}", REG_DOTNET_SP, strVer)
                        End If
                        strOut &= strVer
                        [out].WriteLine(strOut)
                    End If
                    RegKey2.Close()
                End If
            Next
        Catch ex As Exception
            Throw ex
        End Try

        '.NET v4.0 以降（Client Profile）
        Try
            RegKey = Registry.LocalMachine.OpenSubKey(String.Format("{0}\{1}", REG_DOTNET_SETUP, REG_DOTNET_SETUP_V4_CLIENT), False)
            If RegKey Is Nothing Then Exit Try
            strOut = String.Empty
            strVer = RegKey.GetValue(REG_DOTNET_V4_INSTALL, String.Empty).ToString()
            ' Exit Try skips the output line but still runs Finally, which closes the key.
            If strVer <> "1" Then Exit Try
            strVer = RegKey.GetValue(REG_DOTNET_V4_VERSION, String.Empty).ToString()
            If strVer = "0" OrElse strVer = String.Empty Then
                strVer = REG_DOTNET_SETUP_V4_CLIENT
            End If
            strOut = String.Format(".NET Framework v4 Client {0}", strVer)

            strVer = RegKey.GetValue(REG_DOTNET_V4_RELEASE, String.Empty).ToString()
            If strVer = String.Empty Then
                strOut = String.Format("{0} (Release値:なし)", strOut)
            Else
                strOut = String.Format("{0} (Release値:{1})", strOut, strVer)
            End If
            [out].WriteLine(strOut)
        Catch ex As Exception
            Throw ex
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try

        ' .NET v4.0 以降（Full）
        Try
            RegKey = Registry.LocalMachine.OpenSubKey(String.Format("{0}\{1}", REG_DOTNET_SETUP, REG_DOTNET_SETUP_V4_FULL), False)
            ' Exit Sub still runs Finally, so the key is closed; because this is the last check,
            ' leaving the method early skips no other output.
            If RegKey Is Nothing Then Exit Sub
            strOut = String.Empty
            strVer = RegKey.GetValue(REG_DOTNET_V4_INSTALL, String.Empty).ToString()
            If strVer <> "1" Then Exit Sub
            strVer = RegKey.GetValue(REG_DOTNET_V4_VERSION, String.Empty).ToString()
            If strVer = "0" OrElse strVer = String.Empty Then
                strVer = REG_DOTNET_SETUP_V4_FULL
            End If
            strOut = String.Format(".NET Framework v4 Full {0}", strVer)

            strVer = RegKey.GetValue(REG_DOTNET_V4_RELEASE, String.Empty).ToString()
            If strVer = String.Empty Then
                strOut = String.Format("{0} (Release値:なし)", strOut)
            Else
                strOut = String.Format("{0} (Release値:{1})", strOut, strVer)
            End If
            [out].WriteLine(strOut)
        Catch ex As Exception
            Throw ex
        Finally
            If RegKey IsNot Nothing Then RegKey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Copies a single version file from the all-users data folder into the item folder; copyFile
    ''' skips it when it is missing or empty.
    ''' </summary>
    Private Shared Sub writeCRVer(ByVal dir As DirectoryInfo)
        copyFile(dir, combinePath(Pathes.AllUserAppDataPath, My.Settings.all_version_dir, My.Settings.all_version_file))
    End Sub

    ''' <summary>
    ''' 製品末尾までのファイルバージョン情報出力
    ''' </summary>
    ''' <param name="dir"></param>
    ''' <remarks></remarks>
    Private Shared Sub writeCRFileVer(ByVal dir As DirectoryInfo)
        ' Lists every file under the parent of this executable's folder, recursively, one line per
        ' file: "path<TAB>file version<TAB>last write time". A version is read only for .exe and
        ' .dll files. Errors while listing are logged, and only the folder copy below still runs.
        Dim tmpstr As String = String.Empty
        Dim alFiles As ArrayList = Nothing
        Dim strExten As String = String.Empty
        Dim strVersion As String = String.Empty
        Dim fInfo As FileInfo
        Dim strLastUpdate As String = String.Empty
        Dim allFiles As String()
        Dim listed As Boolean = False

        Try
            ' 個々のファイル情報を作成 ################################################################
            allFiles = Directory.GetFiles(Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location).Parent.FullName, "*", SearchOption.AllDirectories)
            alFiles = New ArrayList
            For Each data As String In allFiles
                strVersion = String.Empty
                strLastUpdate = String.Empty
                strExten = System.IO.Path.GetExtension(data)

                If String.Compare(strExten, ".exe", True) = 0 Or String.Compare(strExten, ".dll", True) = 0 Then
                    ' FileVersion can be Nothing for files without version information; the &
                    ' below then writes an empty field.
                    strVersion = FileVersionInfo.GetVersionInfo(data).FileVersion
                End If

                fInfo = My.Computer.FileSystem.GetFileInfo(data)
                ' The long date and long time formats follow the current culture, so this text
                ' varies with machine settings.
                strLastUpdate = fInfo.LastWriteTime.ToLongDateString & " " & fInfo.LastWriteTime.ToLongTimeString

                alFiles.Add(data & vbTab & strVersion & vbTab & strLastUpdate)
            Next

            ' The listing is first written to a file in the current user's data folder, and it is
            ' copied into the item folder only after it has been written completely.
            Using file As TextWriter = New StreamWriter(Utils.combinePath(Utils.Pathes.CurrentUserAppDataPath, My.Settings.file_version_dir) & "\" & My.Settings.file_version_file, False, Encoding.Default)
                Try
                    file.WriteLine(ConfigReader.getConfigStr("Shouhinmei") & "インストール構成ファイル情報")
                    writeSeparatorLine(file)


                    For Each fileLine As Object In alFiles
                        file.WriteLine(fileLine)
                    Next

                    file.WriteLine()
                    file.Flush()

                Finally
                    file.Close()
                End Try
            End Using
            ' Set only after the listing file is fully written, so a failed run does not copy a
            ' listing left over from an earlier run.
            listed = True
        Catch ex As Exception
            Utils.LogError("ファイルバージョン情報の作成に失敗しました。", ex)
        Finally
            If Not alFiles Is Nothing Then alFiles.Clear()

            alFiles = Nothing
        End Try

        ' This copy runs even when the listing failed; copyDir does nothing if the folder is
        ' missing.
        copyDir(dir, combinePath(Application.StartupPath, "RENVOFEN", ConfigReader.getConfigStr("Shouhinmei")), "*")

        If listed Then
            copyDir(dir, combinePath(Utils.Pathes.CurrentUserAppDataPath, My.Settings.file_version_dir), My.Settings.file_version_file)
        End If

    End Sub

    Private Shared Sub writeCRAppLog(ByVal dir As DirectoryInfo)
        copyLog(dir, My.Settings.log_app)
    End Sub

    Private Shared Sub writeCRSysLog(ByVal dir As DirectoryInfo)
        copyLog(dir, My.Settings.log_sys)
    End Sub

    Private Shared Sub writeCRMntLog(ByVal dir As DirectoryInfo)
        copyLog(dir, My.Settings.log_pgm)
    End Sub

    ''' <summary>
    ''' Every log item reads the same log folder and differs only in the file-name pattern taken
    ''' from settings.
    ''' </summary>
    Private Shared Sub copyLog(ByVal dir As DirectoryInfo, ByVal search As String)
        copyDir(dir, combinePath(Utils.Pathes.CurrentUserAppDataPath, My.Settings.log_dir), search)
    End Sub

    ''' <summary>
    ''' Copies the files matching search directly inside path, not those in its subfolders; a
    ''' missing path copies nothing.
    ''' </summary>
    Private Shared Sub copyDir(ByVal dir As DirectoryInfo, ByVal path As String, ByVal search As String)
        If Directory.Exists(path) Then
            For Each fi As String In Directory.GetFiles(path, search)
                copyFile(dir, fi)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Missing and zero-length files are skipped. The copy keeps only the file name and overwrites,
    ''' so when two sources share a name, the last one copied remains.
    ''' </summary>
    Private Shared Sub copyFile(ByVal dir As DirectoryInfo, ByVal path As String)
        Dim fi As New FileInfo(path)
        If fi.Exists AndAlso fi.Length > 0 Then
            fi.CopyTo(combinePath(dir.FullName, fi.Name), True)
        End If
    End Sub

    Private Shared Sub writeCRConf(ByVal dir As DirectoryInfo)
        ' Each entry of the config_files setting is a path relative to the current user's data
        ' folder; combinePath lets a rooted entry replace that base.
        For Each config As String In My.Settings.config_files
            copyFile(dir, combinePath(Utils.Pathes.CurrentUserAppDataPath, config))
        Next
    End Sub

    Private Shared Sub writeProcs(ByVal [out] As TextWriter)
        ' Writes processes sorted by ProcessId, one tab-separated line each, under a header line.
        Using cls As New ManagementClass("Win32_Process")
            cls.Get()

            Dim c As ICollection = cls.GetInstances
            ' An empty instance collection gives Count - 1 = -1, which declares an empty array, so
            ' only the header is written.
            Dim arr(c.Count - 1) As ManagementObject
            c.CopyTo(arr, 0)

            Dim keys(arr.Length - 1) As Object
            For i As Integer = 0 To arr.Length - 1
                keys(i) = arr(i).Item("ProcessId")
            Next
            ' Array.Sort reorders arr by the matching entries in keys, so rows come out in
            ' ascending ProcessId order.
            Array.Sort(keys, arr)

            ' Output Processes Information
            [out].WriteLine("[PID]" & vbTab & _
                            "[PPID]" & vbTab & _
                            "[イメージ名]" & vbTab & _
                            "[ユーザー]" & vbTab & _
                            "[ドメイン]" & vbTab & _
                            "[優先度]" & vbTab & _
                            "[メモリ使用量]" & vbTab & _
                            "[スレッド数]" & vbTab & _
                            "[ハンドル数]" & vbTab & _
                            "[実行ファイル]")
            ' GetOwner fills these two slots with the owner's user name and domain through the
            ' arguments array.
            Dim o_arr(1) As Object
            For Each obj As ManagementObject In arr
                ' Cleared each time so that a process whose owner is not returned does not show
                ' the previous process's owner.
                Array.Clear(o_arr, 0, o_arr.Length)
                Try
                    obj.InvokeMethod("GetOwner", o_arr)
                Catch ex As Exception
                    Utils.LogWarn(String.Format("InvokeMethod（GetOwnerメソッド）の実行時にプロセス情報が取得できませんでした。当該プロセス情報はスキップして処理は続行します。（UTL3IG01.Utils.writeProcs）。【エラーメッセージ】{0}【StackTrace】{1}", ex.Message, ex.StackTrace))
                    ' A process that cannot be queried, for example one that ended after
                    ' enumeration, is logged as a warning and left out.
                    Continue For
                End Try
                [out].WriteLine("[{0}]" & vbTab & _
                                "[{1}]" & vbTab & _
                                "[{2}]" & vbTab & _
                                "[{3}]" & vbTab & _
                                "[{4}]" & vbTab & _
                                "[{5}]" & vbTab & _
                                "[{6}]" & vbTab & _
                                "[{7}]" & vbTab & _
                                "[{8}]" & vbTab & _
                                "[{9}]", _
                                obj.Item("ProcessId"), _
                                obj.Item("ParentProcessId"), _
                                obj.Item("Name"), _
                                o_arr(0), _
                                o_arr(1), _
                                obj.Item("Priority"), _
                                obj.Item("WorkingSetSize"), _
                                obj.Item("ThreadCount"), _
                                obj.Item("HandleCount"), _
                                obj.Item("ExecutablePath"))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Lists the display names under the machine's Uninstall key, sorted with the default comparer.
    ''' If the key is missing, getRegKey returns Nothing and key.SubKeyCount then throws, which ends
    ''' in WorkFile.create's error.
    ''' </summary>
    Private Shared Sub writeApps(ByVal [out] As TextWriter)
        Dim key As RegistryKey = getRegKey(Registry.LocalMachine, _
                                           "SOFTWARE", _
                                           "Microsoft", _
                                           "Windows", _
                                           "CurrentVersion", _
                                           "Uninstall")
        Dim subkey As RegistryKey
        Dim displayName As Object
        Dim appList As ArrayList = New ArrayList(key.SubKeyCount)
        For Each name As String In key.GetSubKeyNames
            subkey = key.OpenSubKey(name)
            displayName = subkey.GetValue("DisplayName")
            ' Entries without a DisplayName, or that carry a ParentKeyName, are left out, so only
            ' top-level named entries appear; duplicate names are kept.
            If Not displayName Is Nothing AndAlso subkey.GetValue("ParentKeyName") Is Nothing Then appList.Add(displayName.ToString)
            subkey.Close()
        Next
        key.Close()
        appList.Sort()

        For Each app As Object In appList
            [out].WriteLine(app)
        Next
    End Sub

    Private Shared Sub writeEventLog(ByVal [out] As TextWriter)
        Dim msg As String
        ' Only the Application and System logs on the local machine are written, each with its
        ' full list of entries under a header.
        For Each evLog As EventLog In EventLog.GetEventLogs(".")
            Select Case evLog.Log
                Case "Application", "System"
                    writeSeparatorLine([out])
                    [out].WriteLine(evLog.LogDisplayName)
                    writeSeparatorLine([out])
                    [out].WriteLine("[日付 時刻] [種類] [ソース] [分類] [イベント] [ユーザー] [コンピュータ] - 説明")
                    For Each entry As EventLogEntry In evLog.Entries
                        msg = entry.Message
                        ' Trim removes surrounding whitespace and line breaks from the message; a
                        ' Nothing message writes an empty description.
                        If Not msg Is Nothing Then msg = msg.Trim
                        ' The time is written as yyyy/MM/dd HH:mm:ss on a 24-hour clock, and
                        ' InstanceId fills the event column.
                        [out].WriteLine("[{0:yyyy/MM/dd HH:mm:ss}] [{1}] [{2}] [{3}] [{4}] [{5}] [{6}] - {7}", _
                                        entry.TimeGenerated, _
                                        entry.EntryType, _
                                        entry.Source, _
                                        entry.Category, _
                                        entry.InstanceId, _
                                        entry.UserName, _
                                        entry.MachineName, _
                                        msg)
                    Next
            End Select
        Next
    End Sub



    ''' <summary>
    ''' 区切り文字
    ''' </summary>
    Private Shared Sub writeSeparatorLine(ByVal [out] As TextWriter)
        ' Used between sections in the text items so that the sections can be told apart within
        ' one file.
        [out].WriteLine("----------------------------------------------------------------")
    End Sub

    ''' <summary>
    ''' Writes every instance of the named WMI class; any exception is swallowed so that one
    ''' unreadable class does not stop the OS item.
    ''' </summary>
    Private Shared Sub writeManagementCls(ByVal [out] As TextWriter, ByVal path As String)
        Try
            Using cls As New ManagementClass(path)
                cls.Get()

                For Each obj As ManagementObject In cls.GetInstances
                    writeManagementObj([out], obj)
                Next
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub writeManagementObj(ByVal [out] As TextWriter, ByVal obj As ManagementObject)
        writeSeparatorLine([out])
        ' The object itself is written first, as a heading line for its properties.
        [out].WriteLine(obj)

        For Each prop As PropertyData In obj.Properties
            Dim val As Object = prop.Value

            ' Array values are joined as {a,b,c}: a three-element array 1, 2, 3 becomes "{1,2,3}"
            ' and an empty array becomes "{}". A Nothing value writes an empty field.
            If Not val Is Nothing AndAlso prop.IsArray Then
                Dim arr As Array = DirectCast(val, Array)
                Dim size As Integer = arr.Length - 1
                Dim element As Integer

                Dim sb As New StringBuilder
                sb.Append("{"c)
                For element = 0 To size
                    If element <> 0 Then
                        sb.Append(","c)
                    End If
                    sb.Append(arr.GetValue(element))
                Next
                sb.Append("}"c)
                val = sb.ToString
            End If
            [out].WriteLine("[{0}] {1}", prop.Name, val)
        Next
    End Sub

    ''' <summary>
    ''' Opens each name in turn below root, read-only. If a middle level is missing, OpenSubKey
    ''' returns Nothing and the next call throws; if the last level is missing, Nothing is returned
    ''' to the caller.
    ''' </summary>
    Private Shared Function getRegKey(ByVal root As RegistryKey, ByVal ParamArray names As String()) As RegistryKey
        Dim ret As RegistryKey = root
        For Each name As String In names
            ret = ret.OpenSubKey(name)
        Next
        Return ret
    End Function

#Region " ヘルプ関係 "

    ''' <summary>
    ''' ZeusCRの全体ヘルプを表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub ShowDRANOLIXHelp()
        Dim HelpFileFullPath As String = String.Empty
        Dim HelpContextId As String
        Dim Classname As String = String.Empty
        Dim Namespace_ As String = String.Empty

        Try

            ' The config value is appended by plain concatenation to the parent of the assembly's
            ' folder, so it must begin with a path separator.
            HelpFileFullPath = Directory.GetParent(Reflection.Assembly.GetExecutingAssembly.Location).Parent.FullName & ConfigReader.getConfigStr("DefaultHelpFilePath")
            Namespace_ = "UTL3IG01"
            Classname = "Readme"
            ' The topic id comes from HelpParser; "-1" is passed when none could be found.
            HelpContextId = Utils.getContextId(Namespace_, Classname)
            Help.ShowHelp(Nothing, HelpFileFullPath, HelpNavigator.TopicId, HelpContextId)

        Catch ex As Exception
            ' Any failure, including a missing help file, shows a fixed message; the exception
            ' text is neither shown nor logged.
            Utils.showError("ヘルプファイルの表示に失敗しました。")
        End Try
    End Sub

    ''' <summary>
    ''' 指定命名空間.クラス名に対応するコンテキストIDを取得
    ''' </summary>
    ''' <param name="_namespace">命名空間</param>
    ''' <param name="_classname">クラス名</param>
    ''' <returns>コンテキストID（エラーの場合は-1で戻すことに・・）</returns>
    ''' <remarks></remarks>
    Private Shared Function getContextId(ByVal _namespace As String, ByVal _classname As String) As String
        ' Starts at "-1" so that every failure path returns that value. An empty result from
        ' HelpParser is also turned into "-1", and an exception additionally shows a dialog.
        Dim ret As String = "-1"

        Try

            ret = HelpParser.GetHelpContextId(_namespace, _classname)
            If ret.Equals(String.Empty) Then
                ret = "-1"
            End If

        Catch ex As Exception
            ret = "-1"
            Utils.showError("ヘルプコンテキストIDの取得に失敗しました。")
        End Try

        Return ret
    End Function

#End Region

#Region "アプリケーション構成ファイルから指定された項目を取得"
    ''' <summary>
    ''' アプリケーション構成ファイルから指定された項目を取得
    ''' </summary>
    ''' <param name="key">キー</param>
    ''' <param name="value">値</param>
    ''' <returns>True:取得成功、False:失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAppSettings(ByVal key As String _
                                          , ByRef value As String) As Boolean
        ' Returns True only for a non-empty value. A missing key or an empty value sets value to
        ' an empty string, logs an error and returns False.
        Dim ret As Boolean = False
        Try
            ' Start and end are logged at debug level; the end line is in Finally, so it is
            ' written on every path.
            Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            value = System.Configuration.ConfigurationManager.AppSettings.Item(key)
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
                Utils.LogError("アプリケーション構成ファイルからの取得失敗：" & key)
            Else
                ret = True
            End If

        Catch ex As Exception
            Utils.LogError("アプリケーション構成ファイルから指定された値を取得時エラー：" & ex.Message)
            ret = False
        Finally
            Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return ret
    End Function
#End Region

#Region "接続先を切り替える（現用⇔予備）"
    ''' <summary>
    ''' 接続先を切り替える（現用⇔予備）。
    ''' </summary>
    ''' <param name="nextDcType">切替後のDCType</param>
    ''' <returns>True:成功、False:失敗</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteConfigChanger(ByVal nextDcType As SorryStatusCheck.DCType) As Boolean
        Dim ret As Boolean = False
        Dim strExecAppName As String = String.Empty
        Dim strArgment As String = String.Empty
        Dim exitCode As Integer = 1

        Try
            Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            If Not GetAppSettings("ExecConfigChanger", strExecAppName) Then
                Throw New Exception("接続先切替アプリケーションEXE名取得失敗")
            Else
                ' The setting holds only a file name, which is resolved against the folder of this
                ' assembly.
                strExecAppName = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\" & strExecAppName
                If strExecAppName.Equals(String.Empty) Then
                    Throw New Exception("接続先切替アプリケーションEXE名取得失敗")
                End If
            End If
            ' Any value other than Primary or Secondary is passed as "Primary".
            Select Case nextDcType
                Case SorryStatusCheck.DCType.Primary
                    strArgment = "Primary"
                Case SorryStatusCheck.DCType.Secondary
                    strArgment = "Secondary"
                Case Else
                    strArgment = "Primary" 'デフォルト
            End Select
            Utils.LogDebug("    起動アプリケーション：" & strExecAppName)
            Utils.LogDebug("    引数：" & strArgment)
            ' Blocks the calling thread until the program ends. Only exit code 0 counts as
            ' success; any other code returns False without a dialog.
            Dim p As Process = Process.Start(strExecAppName, strArgment)
            p.WaitForExit()
            exitCode = p.ExitCode
            p.Dispose()
            Utils.LogInfo("接続先切替アプリケーションRC：" & exitCode)
            If exitCode = 0 Then
                ret = True
            End If

        Catch ex As Exception
            ' Failures to read the setting or to start the program are logged, shown as a dialog
            ' and returned as False.
            ret = False
            Utils.LogError("接続先切替アプリケーション起動時エラー：" & ex.Message)
            Utils.showError("接続先切替アプリケーションの起動に失敗しました。")
        Finally
            Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return ret
    End Function

#End Region

#Region "スプラッシュ処理"

    Public Shared Sub SplashShow()
        ' The flag stops a second call from showing the form again while it is up; it is set only
        ' after Show succeeded.
        If _IsSplashShowing = False Then
            Try
                Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

                SplashForm.Text = ConfigReader.getConfigStr("Shouhinmei")
                SplashForm.Show()

                _IsSplashShowing = True

                'メッセージが詰まり、スプラッシュが表示にならないのを回避
                System.Windows.Forms.Application.DoEvents()
            Catch ex As Exception
                Utils.LogError("スプラッシュ画面表示時エラー：" & ex.Message)
            Finally
                Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' sleepTime is in milliseconds. With a nonzero value the splash is repainted, kept for that
    ''' long and then closed; otherwise it is closed at once. The flag is cleared only when Close
    ''' succeeded, so a failed close leaves it marked as showing.
    ''' </summary>
    Public Shared Sub SplashHide(Optional ByVal sleepTime As Integer = 0)
        If _IsSplashShowing = True Then
            Try
                Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
                If sleepTime <> 0 Then
                    System.Windows.Forms.Application.DoEvents()  'メッセージが詰まり、スプラッシュが非表示にならないのを回避
                    Threading.Thread.Sleep(sleepTime)
                    SplashForm.Close()
                Else
                    SplashForm.Close()
                    System.Windows.Forms.Application.DoEvents()  'メッセージが詰まり、スプラッシュが非表示にならないのを回避
                End If
                _IsSplashShowing = False
            Catch ex As Exception
                Utils.LogError("スプラッシュ画面非表示時エラー：" & ex.Message)
            Finally
                Utils.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
            End Try
        End If
    End Sub

#End Region

#Region "DEBUG用"
    ''' <summary>
    ''' DEBUG用：処理時間を取得する
    ''' DebugLogPFS()とDebugLogPFE()は対として利用
    ''' </summary>
    ''' <param name="sw">Stopwatch</param>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">関数名</param>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub DebugLogPFS(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
        ' sw is ByRef, so the caller's variable receives the new Stopwatch; the other arguments
        ' are not used here.
        sw = Stopwatch.StartNew()
    End Sub

    Public Shared Sub DebugLogPFS(ByRef sw As Object, ByVal msg As Object)
        DebugLogPFS(sw, String.Empty, String.Empty, msg)
    End Sub


    ''' <summary>
    ''' DEBUG用：処理時間を出力する
    ''' DebugLogPFS()とDebugLogPFE()は対として利用
    ''' </summary>
    ''' <param name="sw">Stopwatch</param>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">関数名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub DebugLogPFE(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
        ' sw must hold the Stopwatch from DebugLogPFS or DebugLogPFG: DirectCast fails for any
        ' other type, and a Nothing sw makes Stop throw.
        Dim myStopWatch As Stopwatch = DirectCast(sw, Stopwatch)

        myStopWatch.Stop()
        Dim elapsedTime = myStopWatch.Elapsed()

    End Sub

    Public Shared Sub DebugLogPFE(ByRef sw As Object, ByVal msg As Object)
        DebugLogPFE(sw, String.Empty, String.Empty, msg)
    End Sub

    ''' <summary>
    ''' DEBUG用：処理をログに残す
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">関数名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub DebugLogPFP(ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    End Sub

    Public Shared Sub DebugLogPFP(ByVal msg As Object)
        DebugLogPFP(String.Empty, String.Empty, msg)
    End Sub

    ''' <summary>
    ''' DEBUG用：処理時間を取得する
    ''' DebugLogPFG()とDebugLogPFF()は対として利用
    ''' </summary>
    ''' <param name="sw">Stopwatch</param>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">関数名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub DebugLogPFG(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
        ' An existing Stopwatch is reset to zero and restarted, so the same variable can be passed
        ' again for each timing.
        If sw Is Nothing Then
            sw = Stopwatch.StartNew()
        Else
            Dim myStopWatch As Stopwatch = DirectCast(sw, Stopwatch)
            myStopWatch.Reset()
            myStopWatch.Start()
        End If
    End Sub


    Public Shared Sub DebugLogPFG(ByRef sw As Object, ByVal msg As Object)
        DebugLogPFG(sw, String.Empty, String.Empty, msg)
    End Sub

    ''' <summary>
    ''' DEBUG用：処理時間を表示する
    ''' DebugLogPFG()とDebugLogPFF()は対として利用
    ''' </summary>
    ''' <param name="sw">Stopwatch</param>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">関数名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub DebugLogPFF(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
        Dim myStopWatch As Stopwatch = DirectCast(sw, Stopwatch)


        myStopWatch.Stop()
        Dim elapsedTime = myStopWatch.Elapsed

    End Sub

    Public Shared Sub DebugLogPFF(ByRef sw As Object, ByVal msg As Object)
        DebugLogPFF(sw, String.Empty, String.Empty, msg)
    End Sub
#End Region

#Region "ログ関連"

    ''' <summary>
    ''' The overloads without logUser pass a fixed logUser string.
    ''' </summary>
    Public Shared Sub LogDebug(ByVal message As String)
        Utils.LogDebug("XXXXXXXXXXXXXXXX", message)
    End Sub

    Public Shared Sub LogDebug(ByVal logUser As String, ByVal message As String)
        ' Every log call tags the entry with this assembly's name and the logUser; debug messages
        ' are also passed on to DebugLogPFP.
        Logger.AppLog.Debug(Reflection.Assembly.GetExecutingAssembly.GetName.Name _
            , logUser _
            , message)
        Utils.DebugLogPFP(message)
    End Sub

    Public Shared Sub LogError(ByVal message As String)
        Utils.LogError("XXXXXXXXXXXXXXXX", message)
    End Sub

    Public Shared Sub LogError(ByVal message As String, ByVal ex As Exception)
        ' Folds the exception message and stack trace into one error line after the caller's text.
        Utils.LogError("XXXXXXXXXXXXXXXX", String.Format("{0}／【例外メッセージ】{1}【StackTrace】{2}", message, ex.Message, ex.StackTrace))
    End Sub

    Public Shared Sub LogError(ByVal logUser As String, ByVal message As String)
        Logger.AppLog.Error(Reflection.Assembly.GetExecutingAssembly.GetName.Name _
            , logUser _
            , message)
    End Sub

    Public Shared Sub LogInfo(ByVal message As String)
        Utils.LogInfo("XXXXXXXXXXXXXXXX", message)
    End Sub

    Public Shared Sub LogInfo(ByVal logUser As String, ByVal message As String)
        Logger.AppLog.Info(Reflection.Assembly.GetExecutingAssembly.GetName.Name _
            , logUser _
            , message)
    End Sub

    Public Shared Sub LogWarn(ByVal message As String)
        Utils.LogWarn("XXXXXXXXXXXXXXXX", message)
    End Sub

    Public Shared Sub LogWarn(ByVal logUser As String, ByVal message As String)
        Logger.AppLog.Warn(Reflection.Assembly.GetExecutingAssembly.GetName.Name _
            , logUser _
            , message)
    End Sub


#End Region
End Class
