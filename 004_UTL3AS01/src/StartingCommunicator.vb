' At startup, identifies this terminal from a hash ID, checks its licence status in the database,
' collects OS, hardware, .NET Framework and product version details, syncs the brand name into a
' per-user config file, and writes the terminal details back. RegistTerminalInformation is the
' only driver: it calls the getters in a fixed order, each filling one private field through a
' ByRef argument, and stops at the first step that fails. The result goes back in outParams(0) as
' an SCStat value and outParams(1) as the licence ID. Every database call builds a DataAccessor
' from the shared ActiveKanriInfo table, and the logging helpers also read the user ID from that
' table.
Imports System.Configuration
Imports System.IO
Imports System.Management
Imports System.Text
Imports Microsoft.Win32
Imports System.Xml
Imports UTL2LO03.Logger

Public Class StartingCommunicator : Inherits SuperDialog
    ''' <summary>
    ''' Registry key for the .NET Framework 1.0 setup entry; its Install value is read first to
    ''' decide whether the two hotfix keys below are consulted at all.
    ''' </summary>
    Const REG_DOTNET_SETUP_10 As String = "SOFTWARE\Microsoft\NET Framework Setup\Full\v1.0.3705\1041\Microsoft .NET Framework Full v1.0.3705 (1041)"
    Const REG_DOTNET_INSTALL_10 As String = "Install"
    Const REG_DOTNET_VERSION_10 As String = "Version"
    Const REG_DOTNET_SP_10 As String = "SP"
    ''' <summary>
    ''' Two Active Setup component keys tried in this order for a 1.0 version string; the first one
    ''' with a non-empty Version value wins.
    ''' </summary>
    Const REG_DOTNET_SP_10_A As String = "SOFTWARE\Microsoft\Active Setup\Installed Components\{78705f0d-e8db-4b2d-8193-982bdda15ecd}"
    Const REG_DOTNET_SP_10_B As String = "SOFTWARE\Microsoft\Active Setup\Installed Components\{FDC11A6F-17D1-48f9-9EA3-9051954BAA24}"
    ''' <summary>
    ''' Parent key whose subkeys are enumerated; each subkey name is appended to this path, so the
    ''' trailing backslash is required.
    ''' </summary>
    Const REG_DOTNET_SETUP As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"
    Const REG_DOTNET_INSTALL As String = "Install"
    Const REG_DOTNET_VERSION As String = "Version"
    Const REG_DOTNET_SP As String = "SP"

    ''' <summary>
    ''' Used as the window caption and as the title of every message raised through messageTitle in
    ''' this class.
    ''' </summary>
    Const TITLE_StartingCommunicator As String = "起動時通信"
    Const TITLE_DIALOG As String = "起動時通信"

    ''' <summary>
    ''' Fallback brand name, used when the database gives no brand and also written into a newly
    ''' created brand config file.
    ''' </summary>
    Const DEFAULT_BRAND_NAME As String = "CASH RADAR PBシステム"

    ''' <summary>
    ''' Appended to the APPDATA environment variable by ChkBrandConfig, CrtBrandConfig and
    ''' SetBrandName, so all three always address the same file.
    ''' </summary>
    Const filePassTail As String = "\CASH RADAR for SaaS\conf\brand.config"
    ''' <summary>
    ''' CrtBrandConfig writes an add element with this key under this section, and SetBrandName
    ''' later updates that entry's value; SetBrandName depends on the entry already existing.
    ''' </summary>
    Const sectionName As String = "appSettings"
    Const pstrKeyword As String = "BrandName"

    ''' <summary>
    ''' Passed to every DataAccessor created here, and its user_kanriUserId entry is written into
    ''' each log line, so it must be populated before the first log call.
    ''' </summary>
    Private ActiveKanriInfo As Hashtable = New Hashtable

    ''' <summary>
    ''' These fields are filled in sequence by RegistTerminalInformation; each getter resets its
    ''' target (to empty, or to the default brand) before querying, so values from an earlier run
    ''' are not carried over.
    ''' </summary>
    Private PcLicenceId As String = String.Empty            ' 端末個別ライセンス ID
    Private HashId As String = String.Empty           ' ID
    Private PcKanriStatus As String = String.Empty          ' 端末管理ステータス (0:登録済み, 1:未登録, 2:休止, 3:解約)
    Private OsInfo As String = String.Empty                 ' OS 情報
    Private DotNetInfo As String = String.Empty             ' .NET Framework バージョン情報
    Private DranolixInfo As String = String.Empty               ' DRANOLIX バージョン情報
    Private BrandName As String = String.Empty              ' ブランド名

    ''' <summary>
    ''' Written boxed into outParams(0): Successed=0, Warned=1, Failed=2, StatusReset=3. Callers see
    ''' Failed for blocking errors and Warned for steps that failed after the licence check had
    ''' passed.
    ''' </summary>
    Private Enum SCStat As Integer
        Successed
        Warned
        Failed
        StatusReset
    End Enum

    ''' <summary>
    ''' Ordinals 0 to 6 are compared against CInt of the database status string. InvalidDate (6) has
    ''' no Case of its own, so a status of "6" goes through Case Else.
    ''' </summary>
    Private Enum PCStat As Integer
        Registered
        Unregistered
        Suspended
        Canceled
        Reset
        NoOptionLicence
        InvalidDate
    End Enum

    ''' <summary>
    ''' Seeds ActiveKanriInfo with placeholder values so that logging and DataAccessor creation have
    ''' entries to read before any login data exists.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

        ActiveKanriInfo("com_licenceId") = "未取得"
        ActiveKanriInfo("user_kanriUserId") = "未ログイン"
        ActiveKanriInfo("user_kokyakuCd") = "未ログイン"
        ActiveKanriInfo("kaisha_kokyakuCd") = ""
        ActiveKanriInfo("kaisha_siteaddress") = ""
        ' The namespace of this type also serves as the application ID and as the logger's source
        ' name in every Log helper.
        ActiveKanriInfo("active_appId") = Me.GetType.Namespace
        Me.Text = TITLE_StartingCommunicator

        Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
    End Sub

    ''' <summary>
    ''' Entry point. inParams is the terminal hash ID, and outParams must be a caller-allocated
    ''' array with at least two slots. The three licence steps report Failed (or StatusReset), while
    ''' later information-gathering steps report Warned. Any failure returns at once, so for example
    ''' a missing version file skips the brand sync and the database update entirely.
    ''' </summary>
    Public Sub RegistTerminalInformation(ByVal inParams As String, ByRef outParams() As Object)
        Try
            Call LogInfo(Me.GetType.Namespace & "：開始")
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' The hash ID is kept in a field because it is sent again in the final update call.
            HashId = inParams
            ' Without a licence ID nothing else can be queried, so outParams(1) is left empty
            ' here, unlike every later exit.
            If Not GetPcLicenceId(HashId, PcLicenceId) Then
                Call LogError("端末個別ライセンスＩＤ取得：失敗")
                outParams(0) = SCStat.Failed
                outParams(1) = String.Empty
                Return
            Else
                Call LogInfo("端末個別ライセンスＩＤ取得：成功")
            End If

            If Not GetPcKanriStatus(PcLicenceId, PcKanriStatus) Then
                Call LogError("端末管理ステータス取得：失敗")
                outParams(0) = SCStat.Failed
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("端末管理ステータス取得：成功")
            End If

            ' A Reset status also returns False, but CheckPcKanriStatus has already put
            ' StatusReset in outParams(0). The caller therefore receives StatusReset together with
            ' the licence ID, and no error dialog is shown.
            If Not CheckPcKanriStatus(PcKanriStatus, outParams) Then
                Call LogError("端末管理ステータスチェック：失敗")
                'outParams(0) is set within CheckPcKanriStatus().
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("端末管理ステータスチェック：成功")
            End If

            ' From this step on, failures are warnings: the terminal is licensed, only the
            ' reported details are incomplete.
            If Not GetOsInformation(OsInfo) Then
                Call LogWarn("OS 情報取得：失敗")
                outParams(0) = SCStat.Warned
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("OS 情報取得：成功")
            End If

            If Not GetDotNetFrameworkInformation(DotNetInfo) Then
                Call LogWarn(".NET Framework バージョン情報取得：失敗")
                outParams(0) = SCStat.Warned
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo(".NET Framework バージョン情報取得：成功")
            End If

            If Not GetDranolixVersionInformation(DranolixInfo) Then
                Call LogWarn("DRANOLIX バージョンバージョン情報取得：失敗")
                outParams(0) = SCStat.Warned
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("DRANOLIX バージョン情報取得：成功")
            End If

            ' ブランド名
            If Not GetBrandName(PcLicenceId, BrandName) Then
                ' GetBrandName leaves the default brand in BrandName before returning False, but
                ' the early return means that value is never written to the config.
                Call LogWarn("ブランド名取得：失敗")
                outParams(0) = SCStat.Warned
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("ブランド名取得：成功")
            End If

            ' ブランドコンフィグの存在チェック
            If ChkBrandConfig() = False Then
                ' ChkBrandConfig has already created the conf directory if it was missing, so
                ' CrtBrandConfig only needs to write the file. This must run before SetBrandName,
                ' which opens that file and expects the BrandName key to be present.
                Call LogInfo("ブランドコンフィグ存在チェック：無し")
                CrtBrandConfig()
            End If

            ' ブランド名の書き換え
            If Not SetBrandName(BrandName) Then
                ' A failure here aborts before the database update, so the terminal details are
                ' not refreshed either.
                Call LogWarn("ブランド名書き換え：失敗")
                outParams(0) = SCStat.Warned
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("ブランド名書き換え：成功")
            End If

            ' The values are positional and must stay in the same order as the parameter-name
            ' array inside UpdateTerminalInformation.
            If Not UpdateTerminalInformation(PcLicenceId, HashId, OsInfo, DotNetInfo, DranolixInfo) Then
                Call LogWarn("端末管理情報更新：失敗")
                outParams(0) = SCStat.Warned
                outParams(1) = PcLicenceId
                Return
            Else
                Call LogInfo("端末管理情報更新：成功")
            End If

            outParams(0) = SCStat.Successed
            outParams(1) = PcLicenceId
            Return
        Catch ex As Exception
            ' Unexpected exceptions report Failed with an empty licence ID, even if the ID had
            ' already been obtained.
            Call LogError("端末情報の取得／更新エラー：" & ex.Message)
            messageTitle("UTL_E20024", TITLE_DIALOG, {"端末管理情報"})
            outParams(0) = SCStat.Failed
            outParams(1) = String.Empty
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
            Call LogInfo(Me.GetType.Namespace & ":終了")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the status string to an outcome, shows the matching message for blocking states, and
    ''' returns True only for Registered. A non-numeric status makes CInt throw; the Catch block
    ''' then reports Failed without showing any dialog.
    ''' </summary>
    Private Overloads Function CheckPcKanriStatus(ByVal pks As String, ByRef outParams() As Object) As Boolean
        ' pks: 端末管理ステータス

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' Example: "2" converts to 2, matches Suspended, shows UTL_E20023 and sets Failed.
            Select Case CInt(pks)
                Case PCStat.Registered
                    Call LogInfo("端末管理ステータス：登録済み (処理続行)")
                    outParams(0) = SCStat.Successed
                    Return True
                Case PCStat.Unregistered
                    Call LogError("端末管理ステータス：未登録 (処理中断)")
                    messageTitle("UTL_E20018", TITLE_DIALOG)
                    outParams(0) = SCStat.Failed
                    Return False
                Case PCStat.Suspended
                    Call LogError("端末管理ステータス：休止 (処理中断)")
                    messageTitle("UTL_E20023", TITLE_DIALOG)
                    outParams(0) = SCStat.Failed
                    Return False
                Case PCStat.Canceled
                    Call LogError("端末管理ステータス：解約 (処理中断)")
                    messageTitle("UTL_E20023", TITLE_DIALOG)
                    outParams(0) = SCStat.Failed
                    Return False
                ' Reset is the one non-True outcome that is not an error: it logs at Info level
                ' and shows no message, so the caller can switch to initial registration.
                Case PCStat.Reset
                    Call LogInfo("端末管理ステータス：リセット (初期登録へ移行)")
                    outParams(0) = SCStat.StatusReset
                    Return False
                Case PCStat.NoOptionLicence
                    Call LogError("端末管理ステータス：オプション商品ライセンス無し (処理中断)")
                    messageTitle("UTL_E20023", TITLE_DIALOG)
                    outParams(0) = SCStat.Failed
                    Return False
                ' Logs the field PcKanriStatus rather than pks; the two hold the same value when
                ' called from RegistTerminalInformation.
                Case Else
                    Call LogError("不明な端末管理ステータス:" & PcKanriStatus & " (処理中断)")
                    messageTitle("UTL_E20023", TITLE_DIALOG)
                    outParams(0) = SCStat.Failed
                    Return False
            End Select
        Catch ex As Exception
            Call LogError("端末管理ステータスチェック時エラー：" & ex.Message)
            outParams(0) = SCStat.Failed
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Function

    ''' <summary>
    ''' Builds a slash-separated string of the form caption/SPn/nnnnMB/processor, where any missing
    ''' WMI property is simply omitted. Returns False only when an exception occurs; a missing
    ''' processor key still returns True.
    ''' </summary>
    Public Overloads Function GetOsInformation(ByRef osInfo As String) As Boolean
        Dim strTmp As String = String.Empty

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            GetOsInformation = False
            osInfo = String.Empty

            ' Win32_OperatingSystem クラスから情報を得る.
            Call LogDebug("Win32_OperatingSystem クラスからOS情報取得開始")
            ' WMI lookup through System.Management; exceptions from enumeration are rethrown to
            ' the outer Catch, which turns them into a False result.
            Using clsWinMgmt As New ManagementClass("Win32_OperatingSystem")
                Try
                    Dim enuInstances As ManagementObjectCollection = clsWinMgmt.GetInstances()
                    If Not enuInstances Is Nothing Then
                        For Each objItem As ManagementObject In enuInstances
                            If Not objItem.Item("Caption") Is Nothing Then
                                ' This uses assignment rather than append, so if WMI returns
                                ' several instances, each one restarts the string.
                                osInfo = objItem.Item("Caption").ToString & "/"
                            End If
                            If Not objItem.Item("CSDVersion") Is Nothing Then
                                ' Example: "Service Pack 3" becomes "SP3".
                                osInfo += objItem.Item("CSDVersion").ToString.Replace("Service Pack ", "SP") & "/"
                            End If
                            If Not objItem.Item("TotalVisibleMemorySize") Is Nothing Then
                                ' WMI reports this value in kilobytes; for example, 8388608 \ 1024
                                ' gives "8192MB/". A value beyond Integer range makes CInt throw,
                                ' which ends in False.
                                osInfo += CInt(objItem.Item("TotalVisibleMemorySize")) \ 1024 & "MB/"
                            End If
                        Next
                        Call LogDebug("OS名, サービスパック, メモリ：" & osInfo)
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    clsWinMgmt.Dispose()
                End Try
            End Using
            Call LogDebug("レジストリ「HARDWARE\DESCRIPTION\System\CentralProcessor\0\」からプロセッサ情報取得開始")
            ' Only processor 0 is read. If the key is absent, strTmp stays empty and the string
            ' ends with a trailing slash.
            Dim subKey As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0\", False)
            If Not IsNothing(subKey) Then
                strTmp = subKey.GetValue("ProcessorNameString", String.Empty).ToString
                subKey.Close()
            End If
            Call LogDebug("プロセッサ名：" & strTmp)
            osInfo += strTmp
            Call LogDebug("OS情報：" & osInfo)
        Catch ex As Exception
            Call LogError("OS情報取得時エラー：" & ex.Message)
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Works in two passes. The first pass records a 1.0 install, checked through the two hotfix
    ''' keys. The second pass appends every NDP subkey whose Install value is "1". Returns True even
    ''' when nothing is found, leaving dotNetInfo empty; only an exception returns False.
    ''' </summary>
    Public Overloads Function GetDotNetFrameworkInformation(ByRef dotNetInfo As String) As Boolean
        Dim tmpVersion As String = String.Empty ' Temp ver. holder

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            GetDotNetFrameworkInformation = False
            dotNetInfo = String.Empty

            Dim dotNetSubKey As RegistryKey
            Dim hotFixKey() As String

            ' .NET Framework 1.0 SPx のバージョンがいまいち分かりにくい.
            ' レジストリから取るために, 先ず Net Framework 1.0 SPx が
            ' インストールされているかを確認して, して居れば, そのままここに,
            ' 1.0 SPx としてメモしておき, 後ほどの追記に備える.

            ' ホットフィックスのキー.
            hotFixKey = New String() {REG_DOTNET_SP_10_A, REG_DOTNET_SP_10_B}

            dotNetSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP_10, False)
            If Not dotNetSubKey Is Nothing Then
                tmpVersion = dotNetSubKey.GetValue(REG_DOTNET_INSTALL_10, String.Empty).ToString
                dotNetSubKey.Close()
                ' Install is compared as text, so only the exact string "1" counts as installed.
                If tmpVersion = "1" Then ' インストールされている.

                    ' レジストリからバージョン取得を試みる.
                    For i As Integer = 0 To 1
                        dotNetSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(hotFixKey(i), False)
                        If Not dotNetSubKey Is Nothing Then
                            tmpVersion = dotNetSubKey.GetValue(REG_DOTNET_VERSION, String.Empty).ToString
                            dotNetSubKey.Close()
                            If tmpVersion <> String.Empty Then
                                ' Assumes the version ends in a separator followed by a single
                                ' digit. For example, "1.0.3705.3" becomes "v1.0.3705 SP3/", and
                                ' "1.0.3705.0" becomes "v1.0.3705/".
                                If Microsoft.VisualBasic.Right(tmpVersion, 1) = "0" Then
                                    ' SP ナシ.
                                    tmpVersion = tmpVersion.Substring(0, tmpVersion.Length - 2)
                                Else
                                    ' SP あり.
                                    tmpVersion = tmpVersion.Substring(0, tmpVersion.Length - 2) & Space(1) & "SP" & Microsoft.VisualBasic.Right(tmpVersion, 1)
                                End If
                                dotNetInfo = "v" & tmpVersion & "/"
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            ' Second pass. The parent key is closed right after the subkey names are copied, and
            ' each child key is opened on its own by full path.
            dotNetSubKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP, False)
            If Not dotNetSubKey Is Nothing Then
                ' サブキーの数を取得.
                Dim SubKeys As String() = dotNetSubKey.GetSubKeyNames()
                dotNetSubKey.Close()
                ' Zero subkeys skips the loop, leaving only whatever the 1.0 pass produced.
                Dim HasSubKey As Integer = SubKeys.Count()

                If HasSubKey > 0 Then

                    For i2 As Integer = 0 To SubKeys.Length - 1
                        ' .NET Framework のインストール確認.
                        Dim dotNetSubKey2 As RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP & SubKeys(i2), False)
                        If Not dotNetSubKey2 Is Nothing Then
                            tmpVersion = dotNetSubKey2.GetValue(REG_DOTNET_INSTALL, String.Empty).ToString
                            If tmpVersion = "1" Then  ' インストールされている.

                                ' Net Framework の バージョン情報が「0.0.xxxx.0」や「0」になっている場合があるのを防ぐ為.
                                ' サブキー名から抜き取り.
                                tmpVersion = dotNetSubKey2.GetValue(REG_DOTNET_VERSION, String.Empty).ToString
                                ' A Version of "0" or empty falls back to the subkey name itself.
                                ' For example, subkey "v4" gives "v4", while Version
                                ' "2.0.50727.4927" gives "v2.0.50727.4927".
                                If tmpVersion = "0" OrElse tmpVersion = String.Empty Then
                                    tmpVersion = SubKeys(i2)
                                Else
                                    tmpVersion = "v" & tmpVersion
                                End If
                                dotNetInfo += tmpVersion

                                tmpVersion = dotNetSubKey2.GetValue(REG_DOTNET_SP, String.Empty).ToString
                                ' The SP value is appended only when it is non-zero. For example,
                                ' SP "2" gives " SP2", while "0" or missing gives nothing.
                                If tmpVersion = "0" OrElse tmpVersion = String.Empty Then
                                    tmpVersion = String.Empty
                                Else
                                    tmpVersion = Space(1) & "SP" & tmpVersion
                                End If
                                ' The separator depends on the subkey's index among all subkeys,
                                ' not on whether later subkeys are installed, so a skipped last
                                ' subkey leaves a trailing slash.
                                dotNetInfo += tmpVersion & IIf(i2 < SubKeys.Length - 1, "/", String.Empty).ToString
                            End If
                            dotNetSubKey2.Close()
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            Call LogError(".NET Framework バージョン情報取得エラー" & ex.Message)
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads the product version from an XML file whose location comes from two application
    ''' settings. Returns False when either setting is empty or the file does not exist. When the
    ''' file exists but has no matching entry, it returns True with an empty string.
    ''' </summary>
    Public Overloads Function GetDranolixVersionInformation(ByRef dranolixInfo As String) As Boolean
        Dim filePass As String = String.Empty

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            GetDranolixVersionInformation = False
            dranolixInfo = String.Empty

            '[appSettings]からのファイル名取得
            filePass = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' The base is the machine-wide common application data folder; the configured
            ' directory and file name are concatenated with no separator added, so the settings
            ' must supply their own backslashes.
            Call LogDebug("1:" & filePass)

            If String.IsNullOrEmpty(getConfigStr("AllVersionFileDir")) Then
                GetDranolixVersionInformation = False
                Exit Function
            End If
            filePass += getConfigStr("AllVersionFileDir").ToString
            Call LogDebug("2:" & filePass)

            If String.IsNullOrEmpty(getConfigStr("AllVersionFile")) Then
                GetDranolixVersionInformation = False
                Exit Function
            End If
            filePass += getConfigStr("AllVersionFile").ToString
            Call LogDebug("3:" & filePass)

            ' A missing file is treated as a failure, not as an empty version.
            If File.Exists(filePass) = True Then
                Using sr As New StreamReader(filePass)
                    Using xtr As New XmlTextReader(sr)
                        ' Clearing the resolver keeps the reader from fetching external resources
                        ' such as a DTD while parsing.
                        xtr.XmlResolver = Nothing
                        Do While xtr.Read()
                            xtr.MoveToContent()
                            If xtr.NodeType <> XmlNodeType.Element Then
                                Continue Do
                            End If

                            If xtr.HasAttributes = False Then
                                Continue Do
                            End If

                            ' Only add elements that carry attributes are examined, as in an
                            ' appSettings-style layout.
                            If xtr.Name <> "add" Then
                                Continue Do
                            End If

                            For i As Integer = 0 To xtr.AttributeCount - 1
                                ' Attributes are found by name rather than by position, so the key
                                ' and value attributes may appear in either order.
                                xtr.MoveToAttribute("key")

                                If xtr.Value = "all_version" Then
                                    xtr.MoveToAttribute("value")
                                    If xtr.Value <> String.Empty Then
                                        dranolixInfo = xtr.Value
                                        ' Stops at the first add element whose key is all_version
                                        ' and whose value is non-empty; later duplicates are
                                        ' ignored.
                                        Exit Do
                                    End If
                                End If
                            Next
                        Loop
                        'XmlTextReaderを閉じる
                        xtr.Close()
                        sr.Close()
                    End Using
                End Using
            Else
                GetDranolixVersionInformation = False
                Exit Function
            End If
            Call LogDebug("4:")
        Catch ex As Exception
            Call LogError("DRANOLIX バージョン取得時エラー：" & ex.Message)
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reports whether the brand config file exists and, as a side effect, creates its conf
    ''' directory if missing, so CrtBrandConfig can write the file. An exception is logged and the
    ''' function returns whatever result had been set so far.
    ''' </summary>
    Private Function ChkBrandConfig() As Boolean
        ChkBrandConfig = False
        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            ' Relies on the APPDATA environment variable; the same concatenation is repeated in
            ' CrtBrandConfig and SetBrandName.
            If File.Exists(Environment.GetEnvironmentVariable("APPDATA") & filePassTail) Then
                ChkBrandConfig = True
            End If

            If Not Directory.Exists(Environment.GetEnvironmentVariable("APPDATA") & "\CASH RADAR for SaaS\conf") Then
                Call Directory.CreateDirectory(Environment.GetEnvironmentVariable("APPDATA") & "\CASH RADAR for SaaS\conf")
            End If

        Catch ex As Exception
            Call LogError("ブランドコンフィグ存在チェック時エラー：" & ex.Message)
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Function

    ''' <summary>
    ''' Writes a minimal configuration file containing one appSettings entry with the default brand
    ''' name, giving SetBrandName a key to update. Errors are only logged, so a failed write
    ''' surfaces later as a SetBrandName failure.
    ''' </summary>
    Private Sub CrtBrandConfig()
        Dim xw As XmlTextWriter = Nothing

        Dim fileName As String = String.Empty

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            fileName = Environment.GetEnvironmentVariable("APPDATA") & filePassTail
            ' Checked again here, so calling this method when the file already exists leaves the
            ' file untouched.
            If File.Exists(fileName) = False Then
                xw = New XmlTextWriter(fileName, System.Text.Encoding.UTF8)

                xw.WriteStartDocument()

                xw.WriteWhitespace(vbCrLf)
                xw.WriteStartElement("configuration")

                xw.WriteString(vbCrLf)
                xw.WriteStartElement(sectionName)

                xw.WriteString(vbCrLf)
                ' Produces an element of the form add key="BrandName" value set to the default
                ' brand.
                xw.WriteStartElement("add")
                xw.WriteAttributeString("key", pstrKeyword)
                xw.WriteAttributeString("value", DEFAULT_BRAND_NAME)
                xw.WriteEndElement()

                xw.WriteString(vbCrLf)
                xw.WriteEndElement()

                xw.WriteWhitespace(vbCrLf)
                xw.WriteEndDocument()

                xw.Close()
            End If
        Catch ex As Exception
            ' The Finally block closes the writer on both paths, so a partly written file is not
            ' left locked.
            Call LogError("ブランドコンフィグを作成時エラー：" & ex.Message)
        Finally
            If Not xw Is Nothing Then
                xw.Close()
            End If
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Reads one key from the application's own config file. A missing or empty value is forced to
    ''' String.Empty and raised as an exception, so the caller receives False along with a logged
    ''' error.
    ''' </summary>
    Private Function GetAppSettings(ByVal key As String, ByRef value As String) As Boolean
        '--------------------------------------------------
        ' input:  key, value
        ' output: value: value of key
        '         Return: True  =  get value from config file
        '                 False = not found
        '--------------------------------------------------
        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            value = ConfigurationManager.AppSettings(key)
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
                Throw New Exception("コンフィグファイルからの取得失敗：" & key)
            End If
        Catch ex As Exception
            Call LogError("コンフィグファイルからの取得時エラー：" & ex.Message)
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Rewrites the BrandName entry in the per-user brand config and saves it. Returns False on any
    ''' exception, for example when the file or the BrandName key is missing, because the settings
    ''' lookup then yields Nothing.
    ''' </summary>
    Private Function SetBrandName(ByVal brandname As String) As Boolean
        Dim configMap As ExeConfigurationFileMap = New ExeConfigurationFileMap()
        Dim bRet As Boolean = False
        Dim filename As String = String.Empty

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            filename = Environment.GetEnvironmentVariable("APPDATA") & filePassTail
            configMap.ExeConfigFilename = filename		' ブランドコンフィグのファイル名を設定
            ' Mapping the file name lets this configuration API edit a file other than the running
            ' program's own config.
            Dim config As Configuration = ConfigurationManager.OpenMappedExeConfiguration(configMap, ConfigurationUserLevel.None)
            CType(config.Sections(sectionName), AppSettingsSection).Settings(pstrKeyword).Value = brandname	' ブランド名を書き換える
            ' Without Save, the new value would exist only in memory.
            config.Save()	' セーブする必要あり
            bRet = True
        Catch ex As Exception
            Call LogError("コンフィグファイルからの取得時エラー：" & ex.Message)
            bRet = False
        End Try
        Return (bRet)
    End Function

    Private Function GetBrandSqlId(ByVal pcLicenceId As String) As String

        Return ""
    End Function
    ''' <summary>
    ''' Looks up the terminal's licence ID by hash ID. Success requires a zero result code, exactly
    ''' one table, exactly one row and a non-blank value. Any other outcome is thrown to the outer
    ''' Catch, which shows UTL_E00005 and returns False.
    ''' </summary>
    Public Function GetPcLicenceId(ByVal hashId As String, ByRef returnValue As String) As Boolean
        Dim result As IDataAccessResult

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            GetPcLicenceId = False
            returnValue = String.Empty

            ' A new DataAccessor is created for each lookup from the shared ActiveKanriInfo table
            ' and disposed when the Using block ends.
            Using DataAccessor As New DataAccessor(ActiveKanriInfo)
                Try
                    result = DataAccessor.ExecuteQuery("UTL2WC020001", _
                                                        {"HashId"}, _
                                                        {hashId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    Dim Ds As DataSet = result.DataSet
                    ' Zero rows and duplicate rows are both rejected, so the hash ID must identify
                    ' exactly one terminal.
                    If Ds Is Nothing OrElse Ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If
                    If Ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    End If

                    ' The value read through nvl is trimmed, so a value made only of spaces is
                    ' treated the same as an empty one.
                    returnValue = nvl(Ds.Tables(0), 0, "pc_kobetsu_licence_id", String.Empty).Trim
                    If returnValue = String.Empty Then
                        Throw New Exception("端末個別ライセンスＩＤが NULL or 空")
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    DataAccessor.Dispose()
                End Try
            End Using
        Catch ex As Exception
            ' "端末個別ライセンスＩＤの取得に失敗しました。\n本処理を終了します。"
            Call LogError("端末個別ライセンスＩＤ取得エラー：" & ex.Message)
            messageTitle("UTL_E00005", TITLE_DIALOG)
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 端末管理ステータスの取得
    ''' </summary>
    ''' <param name="pcLicenceId">端末個別ライセンスID (IN)</param>
    ''' <param name="returnValue">端末管理ステータス (OUT)</param>
    ''' <returns>True: 取得成功, False: 取得失敗</returns>
    ''' <remarks></remarks>
    Public Function GetPcKanriStatus(ByVal pcLicenceId As String, ByRef returnValue As String) As Boolean
        ' Same validation chain as GetPcLicenceId, but keyed by licence ID. The status string is
        ' returned unconverted; the numeric interpretation happens in CheckPcKanriStatus.
        Dim result As IDataAccessResult

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            GetPcKanriStatus = False
            returnValue = String.Empty

            Using DataAccessor As New DataAccessor(ActiveKanriInfo)
                Try
                    result = DataAccessor.ExecuteQuery("UTL2WC020101", _
                                                        {"PcLicenceId"}, _
                                                        {pcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    Dim Ds As DataSet = result.DataSet
                    If Ds Is Nothing OrElse Ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If
                    If Ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    End If

                    returnValue = nvl(Ds.Tables(0), 0, "pc_kanri_status", String.Empty).Trim
                    If returnValue = String.Empty Then
                        Throw New Exception("端末管理ステータスが NULL or 空")
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    DataAccessor.Dispose()
                End Try
            End Using
        Catch ex As Exception
            ' "端末管理情報の取得に失敗しました。/n本処理を終了します。"
            Call LogError("端末管理ステータス取得エラー：" & ex.Message)
            ' Shares message UTL_E20021 with GetBrandName; only the inserted item name differs.
            messageTitle("UTL_E20021", TITLE_DIALOG, {"端末管理ステータス"})
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sends the five collected values as named parameters in one non-query call, and succeeds only
    ''' when the returned count is exactly 1.
    ''' </summary>
    Private Function UpdateTerminalInformation(ByVal ParamArray params() As String) As Boolean
        '引数に対しParamArrayを定義することで可変長引数を設定できます。
        '呼び出し側は引数を半角カンマ区切りで連ねる事で値を設定できます。

        Dim result As IDataAccessResult

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            UpdateTerminalInformation = False

            ' 指定端末個別ライセンス ID の端末管理情報を更新する.
            Using DataAccessor As New DataAccessor(ActiveKanriInfo)
                Try
                    ' The names and params are paired by position, so params must contain exactly
                    ' these five values in this order.
                    result = DataAccessor.ExecuteNonQuery("UTL2WC020002", _
                                                           {"PcLicenceId", "HashId", "OsInfo", "DotNetInfo", "DranolixInfo"}, _
                                                           params)
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    Dim Ds As DataSet = result.DataSet
                    If Ds Is Nothing OrElse Ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If
                    ' The first cell of the returned table is read with "0" as the fallback, so a
                    ' null cell counts as zero updates. For example, a count of 0 or 2 raises an
                    ' error, shows UTL_E20024 and returns False.
                    If CInt(nvl(Ds.Tables(0), 0, 0, "0")) <> 1 Then
                        Throw New Exception("更新件数エラー")
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    DataAccessor.Dispose()
                End Try
            End Using
        Catch ex As Exception
            ' "端末管理情報の更新に失敗しました。/n本処理を終了します。"
            Call LogError("端末管理情報更新エラー：" & ex.Message)
            messageTitle("UTL_E20024", TITLE_DIALOG, {"端末管理情報"})
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True

    End Function

    ''' <summary>
    ''' ブランド名の取得
    ''' </summary>
    ''' <param name="pcLicenceId">端末個別ライセンスID (IN)</param>
    ''' <param name="returnValue">ブランド名 (OUT)</param>
    ''' <returns>True: 取得成功, False: 取得失敗</returns>
    ''' <remarks></remarks>
    Private Function GetBrandName(ByVal pcLicenceId As String, ByRef returnValue As String) As Boolean
        ' Resolves the brand name in up to two queries. Customer type "1" uses brand_name from the
        ' first row. Type "4" consults a second query chosen by whether group_id is set. Any other
        ' type keeps the default brand and returns True.
        Dim result As IDataAccessResult
        Dim Ds As DataSet
        Dim bunruiCd As String = String.Empty
        Dim KokyakutType As String = String.Empty
        Dim groupId As String = String.Empty

        Try
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            GetBrandName = False
            ' The default is set before querying, so a True result always carries a non-empty
            ' brand.
            returnValue = DEFAULT_BRAND_NAME

            Using DataAccessor As New DataAccessor(ActiveKanriInfo)
                Try
                    result = DataAccessor.ExecuteQuery("UTL2WC020806", _
                                                        {"PcLicenceId"}, _
                                                        {pcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    Ds = result.DataSet
                    If Ds Is Nothing OrElse Ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If
                    If Ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    End If

                    ' kokyaku_cd is reused as the KokyakuCd parameter of the second query in the
                    ' type "4" branches.
                    bunruiCd = Ds.Tables(0).Rows(0).Item("kokyaku_cd").ToString
                    KokyakutType = Ds.Tables(0).Rows(0).Item("kokyaku_type").ToString
                    ' group_id stays empty when the column is DBNull, which sends the type "4"
                    ' case down the no-group branch.
                    If Ds.Tables(0).Rows(0).Item("group_id") IsNot DBNull.Value AndAlso Ds.Tables(0).Rows(0).Item("group_id") IsNot Nothing Then
                        groupId = Ds.Tables(0).Rows(0).Item("group_id").ToString
                    End If

                    ' DirectCast requires the brand column to hold a String; any other type throws
                    ' and the method returns False. A null or empty column falls back to the
                    ' default brand.
                    If KokyakutType.Equals("1") Then
                        If Ds.Tables(0).Rows(0).Item("brand_name") Is DBNull.Value OrElse Ds.Tables(0).Rows(0).Item("brand_name") Is Nothing OrElse Ds.Tables(0).Rows(0).Item("brand_name").Equals(String.Empty) Then
                            returnValue = DEFAULT_BRAND_NAME
                        Else
                            returnValue = DirectCast(Ds.Tables(0).Rows(0).Item("brand_name"), String)
                        End If
                    ElseIf KokyakutType.Equals("4") Then
                        '社内運用の場合、グループID登録有無により参照先のブランド名が異なる
                        If groupId Is Nothing OrElse groupId.Equals(String.Empty) Then
                            'グループID未登録ならパートナー会社顧客情報にあるブランド名を使用
                            result = DataAccessor.ExecuteQuery("UTL2WC020808", _
                                                    {"KokyakuCd"}, _
                                                    {bunruiCd})
                            ' No group ID: the second query returns FC_BRAND_NAME, or the default
                            ' when it is blank. The same single-table, single-row checks apply.
                            If result.ResultCode <> 0 Then
                                Throw New Exception(result.ErrorMessage)
                            End If
                            Ds = result.DataSet
                            If Ds Is Nothing OrElse Ds.Tables.Count <> 1 Then
                                Throw New Exception("システムエラー")
                            End If
                            If Ds.Tables(0).Rows.Count <> 1 Then
                                Throw New Exception("取得件数エラー")
                            End If
                            If Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME") Is DBNull.Value OrElse Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME") Is Nothing OrElse Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME").Equals(String.Empty) Then
                                'ブランド名未登録ならデフォルトブランド名を使用
                                returnValue = DEFAULT_BRAND_NAME
                            Else
                                returnValue = DirectCast(Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME"), String)
                            End If
                        Else
                            ' With a group ID, FC_KOKYAKU_ID decides the source column. For
                            ' example, FC_KOKYAKU_ID null with AO_BRAND_NAME "X" yields "X", while
                            ' a non-empty FC_KOKYAKU_ID uses FC_BRAND_NAME instead.
                            result = DataAccessor.ExecuteQuery("UTL2WC020807", _
                                                    {"KokyakuCd"}, _
                                                    {bunruiCd})
                            If result.ResultCode <> 0 Then
                                Throw New Exception(result.ErrorMessage)
                            End If
                            Ds = result.DataSet
                            If Ds Is Nothing OrElse Ds.Tables.Count <> 1 Then
                                Throw New Exception("システムエラー")
                            End If
                            If Ds.Tables(0).Rows.Count <> 1 Then
                                Throw New Exception("取得件数エラー")
                            End If
                            If Ds.Tables(0).Rows(0).Item("FC_KOKYAKU_ID") Is DBNull.Value OrElse Ds.Tables(0).Rows(0).Item("FC_KOKYAKU_ID") Is Nothing OrElse Ds.Tables(0).Rows(0).Item("FC_KOKYAKU_ID").Equals(String.Empty) Then
                                If Ds.Tables(0).Rows(0).Item("AO_BRAND_NAME") Is DBNull.Value OrElse Ds.Tables(0).Rows(0).Item("AO_BRAND_NAME") Is Nothing OrElse Ds.Tables(0).Rows(0).Item("AO_BRAND_NAME").Equals(String.Empty) Then
                                    'ブランド名未登録ならデフォルトブランド名を使用
                                    returnValue = DEFAULT_BRAND_NAME
                                Else
                                    returnValue = DirectCast(Ds.Tables(0).Rows(0).Item("AO_BRAND_NAME"), String)
                                End If
                            Else
                                If Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME") Is DBNull.Value OrElse Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME") Is Nothing OrElse Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME").Equals(String.Empty) Then
                                    'ブランド名未登録ならデフォルトブランド名を使用
                                    returnValue = DEFAULT_BRAND_NAME
                                Else
                                    returnValue = DirectCast(Ds.Tables(0).Rows(0).Item("FC_BRAND_NAME"), String)
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    DataAccessor.Dispose()
                End Try
            End Using
        Catch ex As Exception
            ' "ブランド名の取得に失敗しました。/n本処理を終了します。"
            Call LogError("ブランド名取得エラー：" & ex.Message)
            ' Errors from either query reach this handler; returnValue may still hold the default
            ' brand at this point.
            messageTitle("UTL_E20021", TITLE_DIALOG, {"ブランド名"})
            Return False
        Finally
            Call LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' All four log helpers tag entries with this type's namespace and with the user_kanriUserId
    ''' value from ActiveKanriInfo, which holds the constructor placeholder unless the table is
    ''' updated elsewhere.
    ''' </summary>
    Private Overloads Sub LogDebug(ByVal message As String)
        AppLog.Debug(Me.GetType.Namespace, ActiveKanriInfo("user_kanriUserId"), message)
    End Sub

    Private Overloads Sub LogError(ByVal message As String)
        AppLog.Error(Me.GetType.Namespace, ActiveKanriInfo("user_kanriUserId"), message)
    End Sub

    Private Overloads Sub LogInfo(ByVal message As String)
        AppLog.Info(Me.GetType.Namespace, ActiveKanriInfo("user_kanriUserId"), message)
    End Sub

    Private Overloads Sub LogWarn(ByVal message As String)
        AppLog.Warn(Me.GetType.Namespace, ActiveKanriInfo("user_kanriUserId"), message)
    End Sub

End Class
