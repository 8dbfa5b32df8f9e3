' Runs the launcher's start-up sequence for a Windows Forms program. Main prepares logging,
' placeholder management info, display colours and the working directory, then hands the exit code
' returned by StartApplication to Environment.Exit. StartApplication walks a fixed chain of steps:
' maintenance state, duplicate launch, data-centre switch, data directories, licence file,
' start-up communication and program maintenance. It stops at the first step that fails and
' returns an ASStat value. The licence file path, hash ID and terminal licence ID are kept in
' fields, so each later step relies on an earlier one having filled them in. External work runs as
' separate executables or as a registration DLL invoked by name, and the splash window is hidden
' around steps that may show their own dialogs, then shown again.
Imports System.ComponentModel
Imports System.IO
Imports UTL2LO03

''' <summary>
''' Main reaches this class through its default instance and uses it as a form (Text, BackColor,
''' Close). The private fields carry results from one start-up step to the next, so the steps must
''' keep the order StartApplication calls them in.
''' </summary>
Public Class ApplicationStarter
    ''' <summary>
    ''' アプリケーション開始
    ''' </summary>
    Const CS_APP_NAME As String = "CASH RADAR PBシステム"
    ''' <summary>
    ''' Log configuration used when the LOG_CONFIG app setting is missing or empty.
    ''' </summary>
    Const CS_LOG_CONFIG As String = "common"

    ''' <summary>
    ''' モジュールタイトル
    ''' </summary>
    Const TITLE_ApplicationStarter As String = "アプリケーション起動"
    Const TITLE_DIALOG As String = "アプリケーション起動"

    ''' <summary>
    ''' Product name used as the splash window title, set once in Main.
    ''' </summary>
    Private _AppName As String = String.Empty

    Private _LogConfig As String = String.Empty
    ''' <summary>
    ''' Management info keyed by name. Main fills it with placeholders, and every log helper and
    ''' SetDisplayColor read its user_kanriUserId entry.
    ''' </summary>
    Private _ActiveKanriInfo As Hashtable = New Hashtable
    ''' <summary>
    ''' Settings handed to Logger.Configure in Main.
    ''' </summary>
    Private _EnvVars As Hashtable = New Hashtable
    ''' <summary>
    ''' First command-line argument, lower-cased and with every "/" and "-" removed.
    ''' </summary>
    Private _OperationMode As String = String.Empty

    ''' <summary>
    ''' Hash ID read from the licence file, then sent to the start-up communicator.
    ''' </summary>
    Private _HashId As String = String.Empty
    Private _KokyakuCd As String = String.Empty
    ''' <summary>
    ''' Terminal licence ID, set by DoRegist or DoCommunicate and passed as an argument to both
    ''' program-maintenance executables.
    ''' </summary>
    Friend _PcLicenceId As String = String.Empty
    Private _PcKanriStatus As String = String.Empty

    ''' <summary>
    ''' Filled by LicenceUtil.GetLicenceFilePath. It must be set before DoRegist, because
    ''' ExecuteInitialRegister passes it to the registration module.
    ''' </summary>
    Private _LicenceFilePath As String = String.Empty

    ''' <summary>
    ''' Tracks whether the splash is open, so repeated SplashShow or SplashHide calls do nothing.
    ''' </summary>
    Private _IsSplashShowing As Boolean = False
    Private Property IsSplashShowing() As Boolean
        Get
            Return _IsSplashShowing
        End Get
        Set(ByVal value As Boolean)
            _IsSplashShowing = value
        End Set
    End Property

    ''' <summary>
    ''' Process exit codes. The literal returns in StartApplication match these values: 2 is Failed,
    ''' 3 is Aborted and 4 is Sorry.
    ''' </summary>
    Private Enum ASStat As Integer
        Successed = 0
        SuccessedAndContinue = 1
        Failed = 2
        Aborted = 3
        Sorry = 4
    End Enum

    ''' <summary>
    ''' Status codes the registration module writes to r("ExitStatus"). Values 0 to 3 line up with
    ''' ASStat, so each case copies the matching ASStat value into the exit code.
    ''' </summary>
    Private Enum IRStat As Integer
        Successed = 0
        SuccessedAndContinue = 1
        Failed = 2
        Aborted = 3
    End Enum

    ''' <summary>
    ''' Status codes read from slot 0 of the start-up communicator's result array. StatusReset
    ''' triggers a fresh registration.
    ''' </summary>
    Private Enum SCStat As Integer
        Successed = 0
        Warned = 1
        Failed = 2
        StatusReset = 3
    End Enum

    Private Enum PMStat As Integer
        Successed = 0
        Failed = 1
    End Enum

    <STAThread()> _
    Public Shared Sub Main()
        Try
            Dim target As ApplicationStarter = ApplicationStarter
            ' Int32.MinValue means no step has recorded an outcome yet. The steps below overwrite
            ' it with an ASStat value.
            Environment.ExitCode = Int32.MinValue
            ' Placeholder values in use before any login. The log helpers tag every line with
            ' user_kanriUserId, so all start-up logs carry "未ログイン".
            target._ActiveKanriInfo("com_licenceId") = "未取得"
            target._ActiveKanriInfo("user_kanriUserId") = "未ログイン"
            target._ActiveKanriInfo("user_kokyakuCd") = "未ログイン"
            target._ActiveKanriInfo("kaisha_kokyakuCd") = ""
            target._ActiveKanriInfo("kaisha_siteaddress") = ""
            target._ActiveKanriInfo("active_appId") = "UTL3AS01"

            ' Log files are saved under the user's roaming application-data folder.
            target._EnvVars("DRANOLIX_Logfile_SavePath") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            ' The IIf arguments are evaluated left to right, so GetAppSettings fills _LogConfig
            ' before the true-part reads it. A missing LOG_CONFIG therefore yields "common".
            target._EnvVars("DRANOLIX_LICENSE_ID") = IIf(target.GetAppSettings("LOG_CONFIG", target._LogConfig), target._LogConfig, CS_LOG_CONFIG)

            Call Logger.Configure(target._EnvVars)
            target.LogInfo("ログ初期化完了・ログ出力開始")
            target.LogInfo(target.GetType.Namespace & "：開始")
            target.LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' An empty or missing Shouhinmei falls back to CS_APP_NAME, and a warning is logged.
            If Not String.IsNullOrEmpty(getConfigStr("Shouhinmei")) Then
                target._AppName = getConfigStr("Shouhinmei").ToString
            Else
                target._AppName = CS_APP_NAME
                target.LogWarn("renvofen.config から商品名取得失敗のためデフォルト値を使用：" & target._AppName)
            End If
            target.Text = TITLE_ApplicationStarter
            ' Colour settings are looked up for the placeholder user ID before BackColor reads the
            ' colour ID on the next line.
            SetDisplayColor(target._ActiveKanriInfo)
            target.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back

            ' UTL3AS01.exeが存在するディレクトリとカレントディレクトリの取得及び比較
            Dim exe_path As String = String.Empty
            Dim cur_path As String = String.Empty
            ' Compares the folder holding the running assembly with the current directory. A
            ' launch from a shortcut or another program can leave these different.
            exe_path = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
            cur_path = Environment.CurrentDirectory
            If exe_path <> cur_path Then
                ' 両者が異なる場合は正しいカレントディレクトリを再設定する
                Logger.AppLog.Info("UTL3AS01", "未ログイン", "「UTL3AS01.exeが存在するディレクトリ ≠ カレントディレクトリ」である為、カレントディレクトリを再設定します。")
                Logger.AppLog.Info("UTL3AS01", "未ログイン", String.Format("[System.Reflection.Assembly.GetExecutingAssembly().Location:{0}] / [Environment.CurrentDirectory:{1}]", exe_path, cur_path))
                ' Resetting the current directory matters later, because ExecuteProgramMaintenance
                ' uses its configured path without joining it to the exe folder. A relative value
                ' would resolve against this directory.
                Environment.CurrentDirectory = exe_path
                Logger.AppLog.Info("UTL3AS01", "未ログイン", "カレントディレクトリを再設定しました。")
                Logger.AppLog.Info("UTL3AS01", "未ログイン", String.Format("[System.Reflection.Assembly.GetExecutingAssembly().Location:{0}] / [Environment.CurrentDirectory:{1}]", exe_path, Environment.CurrentDirectory))
            End If

            ' アプリケーション起動処理実行
            Environment.Exit(target.StartApplication)
            target = Nothing

        Catch ex As Exception
            ' Any exception during this set-up is reported in a message box, and the process ends
            ' with ASStat.Failed (2).
            ApplicationStarter.LogError("起動時エラー：" & ex.Message)
            MessageBox.Show("アプリケーションの起動に失敗しました。" & vbCrLf & "[" & ex.Message & "]", "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Environment.ExitCode = ASStat.Failed
            Application.Exit()
        Finally
            Logger.AppLog.Info("UTL3AS01", "未ログイン", "Main：終了")
        End Try
    End Sub

    ''' <summary>
    ''' Runs each start-up step in order and returns the value Main passes to Environment.Exit.
    ''' Early exits return 2, 3 or 4 directly, or the exit code a sub-step has set. The normal end
    ''' returns Environment.ExitCode as it stands, which is Int32.MinValue if no step assigned it.
    ''' </summary>
    Private Function StartApplication() As Integer
        Dim returnStat As Boolean = True
        Dim cmdArgs() As String
        Try

            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            '---------------------------------
            'スプラッシュ画面表示
            SplashShow()

            '--------------------------------------------
            '1.Sorry状態確認
            '--------------------------------------------
            If SorryStatusCheck.IsSorryStatus(returnStat) Then
                ' A True result from IsSorryStatus counts as the check itself failing. Otherwise
                ' returnStat, which starts as True, decides whether the server is in maintenance.
                LogError("Sorry チェック：失敗")
                messageTitle("UTL_E20026", TITLE_ApplicationStarter)
                Environment.ExitCode = ASStat.Failed
                Return 2
            ElseIf returnStat Then
                ' Maintenance case: the splash is closed before the message, and the launcher ends
                ' with ASStat.Sorry (4).
                SplashHide()
                LogInfo("システムメンテナンス中のためWEBサーバへの接続不可")
                messageTitle("UTL_E20027", TITLE_ApplicationStarter)
                Environment.ExitCode = ASStat.Sorry
                Return 4
            End If
            LogInfo("Sorry チェック：成功")

            '--------------------------------------------
            '2.コマンドライン引数取得
            '--------------------------------------------
            cmdArgs = System.Environment.GetCommandLineArgs()
            ' Element 0 is the program path, so a count above 1 means at least one argument was
            ' given. For example "/Debug" becomes "debug" and "-a-b" becomes "ab".
            If cmdArgs.Count > 1 Then
                _OperationMode = cmdArgs(1).Replace("/", String.Empty).Replace("-", String.Empty).ToLower
                LogDebug("起動オプション：" & _OperationMode)
            End If

            '--------------------------------------------
            '3.多重起動チェック
            '--------------------------------------------
            If ProcessCheck.IsMultipleExecuted() Then
                ' A duplicate launch ends with ASStat.Failed (2) after message UTL_E20001.
                LogError("多重起動チェック：失敗")
                messageTitle("UTL_E20001", TITLE_ApplicationStarter)
                Environment.ExitCode = ASStat.Failed
                Return 2
            End If
            LogInfo("多重起動チェック：成功")

            '--------------------------------------------
            '4.Primary ⇔ Secondary 切り替えの必要性が認められていた場合
            '  接続先データセンター切り替えアプリを実行する
            '--------------------------------------------
            If SorryStatusCheck.IsNeedDcTypeChange Then
                ' Before the changer runs, the splash stays up for 3 seconds and then closes. It
                ' reopens only after the changer succeeds, so a failure returns 2 with no splash.
                LogInfo("接続先データセンターの切替が必要と判断されました。")
                SplashHide(3000)
                If Not ExecuteConfigChanger(SorryStatusCheck.ThisTimeDcType) Then
                    LogError("接続先データセンターの切替：失敗")
                    Environment.ExitCode = ASStat.Failed
                    Return 2
                End If
                SplashShow()
                LogInfo("接続先データセンターの切替：成功")
            End If

            '---------------------------------------------------------------------------------------------------
            '5-1.全ユーザ共通データ格納ディレクトリ存在確認
            '5-2.ユーザ個別データ格納ディレクトリ存在確認
            '---------------------------------------------------------------------------------------------------
            If Not DirectoryCheck.IsExistsCommonAppDir() Then
                ' Each directory check returns 2 on failure without showing a message of its own
                ' here.
                LogError("全ユーザ共通データ格納ディレクトリの存在チェック：失敗")
                Environment.ExitCode = ASStat.Failed
                Return 2
            End If
            LogInfo("全ユーザ共通データ格納ディレクトリの存在チェック：成功")

            If Not DirectoryCheck.IsExistsAppDataDir(True) Then
                LogError("ユーザ個別データ格納ディレクトリの存在チェック：失敗")
                Environment.ExitCode = ASStat.Failed
                Return 2
            End If
            LogInfo("ユーザ個別データ格納ディレクトリの存在チェック：成功")

            '--------------------------------------------
            '6-1.ライセンスファイル配置パス取得
            '6-2.ライセンスファイル存在チェック
            '6-3.ライセンスファイル未存在時の初期登録
            '--------------------------------------------
            If Not LicenceUtil.GetLicenceFilePath(_LicenceFilePath) Then
                ' Without a path, neither the registration nor the hash lookup below can run.
                LogError("ライセンスファイル配置パス取得：失敗")
                Environment.ExitCode = ASStat.Failed
                Return 2
            End If
            LogInfo("ライセンスファイル配置パス取得：成功")

            ' A missing licence file means this terminal has not been registered, so registration
            ' runs with the splash closed.
            If Not File.Exists(_LicenceFilePath) Then
                LogInfo("ライセンスファイルが存在しないため初期登録を実行")
                SplashHide()
                If Not DoRegist() Then
                    ' Returns the exit code the registration path set. For example, registration
                    ' status 0 ends the launcher with 0, and status 3 ends it with 3.
                    Return Environment.ExitCode
                End If
                SplashShow()
                LogInfo("初期登録実行：成功")
            End If

            ' ライセンスファイルからハッシュＩＤ取得
            If Not LicenceUtil.GetHashId(_LicenceFilePath, _HashId) Then
                ' This runs after the registration branch, so on a first start the file at
                ' _LicenceFilePath is read only once DoRegist has succeeded.
                LogError("ハッシュＩＤ取得：失敗")
                Environment.ExitCode = ASStat.Failed
                Return 2
            End If
            LogInfo("ハッシュＩＤ取得：成功")

            '--------------------------------------------
            '7.起動時通信
            '--------------------------------------------
            If Not DoCommunicate() Then
                ' DoCommunicate has already set the exit code, so it is passed through unchanged.
                Return Environment.ExitCode
            End If
            LogInfo("起動時通信実行：成功")

            '-------------------------------------------------------------------------------------------------
            '8.プログラムメンテナンスモジュール更新
            '-------------------------------------------------------------------------------------------------
            Select Case FlowControlModule.CheckUpdateModules()
                ' Needs an update: the updater is started elevated instead of running program
                ' maintenance directly.
                Case FlowControlModule.EnumProcStatus.NeedUpdate
                    LogInfo("プログラムメンテナンスモジュール更新：必要あり")
                    If Not UpdateProgramMaintenanceModules() Then
                        LogError("プログラムメンテナンスモジュール更新：失敗")
                        Environment.ExitCode = ASStat.Failed
                        Return 2
                    End If
                    LogInfo("プログラムメンテナンスモジュール更新：成功")
                Case FlowControlModule.EnumProcStatus.NoNeedUpdate
                    LogInfo("プログラムメンテナンスモジュール更新：必要なし")
                    ' No update needed: the program-maintenance executable is started with the
                    ' terminal licence ID.
                    If Not ExecuteProgramMaintenance() Then
                        LogError("プログラムメンテナンス実行：失敗")
                        Environment.ExitCode = ASStat.Failed
                        Return 2
                    End If
                    LogInfo("プログラムメンテナンス実行：成功")
                Case FlowControlModule.EnumProcStatus.Cancel
                    LogError("プログラムメンテナンスモジュール更新チェック：キャンセル")
                    ' A cancelled check ends with ASStat.Aborted (3).
                    Environment.ExitCode = ASStat.Aborted
                    Return 3
                Case FlowControlModule.EnumProcStatus.Abort
                    LogError("プログラムメンテナンスモジュール更新チェック：失敗")
                    Environment.ExitCode = ASStat.Failed
                    Return 2
                Case Else
                    LogError("プログラムメンテナンスモジュール更新チェック：未定義の処理結果(失敗)")
                    Environment.ExitCode = ASStat.Failed
                    Return 2
            End Select

            '-------------------------------------------------------------------------------------------------
            ' 9.一連の起動処理正常終了
            '-------------------------------------------------------------------------------------------------
            ' スプラッシュ画面を数秒間表示してから閉じる
            SplashHide(3000)
            ' Closing the starter form follows the 3-second splash pause. The function then
            ' returns the exit code at its end.
            Me.Close()

        Catch ex As Exception
            LogError("アプリケーション起動時エラー：" & ex.Message)
            ' After the log lines in Finally, execution reaches the final Return, which yields 2.
            Environment.ExitCode = ASStat.Failed
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
            LogInfo(Me.GetType.Namespace & "：終了")
        End Try

        Return Environment.ExitCode
    End Function

    ''' <summary>
    ''' アプリケーション構成ファイルから指定された値を取得
    ''' </summary>
    ''' <param name="key">値を取得したい項目</param>
    ''' <param name="value">取得した値</param>
    ''' <returns>処理結果(True:正常終了/False:異常終了)</returns>
    ''' <remarks></remarks>
    Private Function GetAppSettings(ByVal key As String, ByRef value As String) As Boolean
        ' Reads a string app setting. A missing or empty value sets value to String.Empty and
        ' returns False, so callers cannot tell the two apart.
        Dim resultStatus As Boolean = False

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' AppSettings.Item returns Nothing for an absent key, and the next check covers that.
            value = Configuration.ConfigurationManager.AppSettings.Item(key)
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
                LogError("アプリケーション構成ファイルからの取得失敗：" & key)
                Exit Try
            End If

            resultStatus = True

        Catch ex As Exception
            LogError("アプリケーション構成ファイルから指定された値を取得時エラー：" & ex.Message)
            resultStatus = False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return resultStatus
    End Function

    ''' <summary>
    ''' アプリケーション構成ファイルから指定された値を取得
    ''' </summary>
    ''' <param name="key">値を取得したい項目</param>
    ''' <param name="value">取得した値</param>
    ''' <returns>処理結果(True:正常終了/False:異常終了)</returns>
    ''' <remarks></remarks>
    Private Function GetAppSettings(ByVal key As String, ByRef value As Integer) As Boolean
        ' Integer overload. A missing or empty value gives Int32.MinValue and False.
        Dim resultStatus As Boolean = False
        Dim resultStrBuff As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            If String.IsNullOrEmpty(Configuration.ConfigurationManager.AppSettings.Item(key)) Then
                value = Int32.MinValue
                LogError("アプリケーション構成ファイルからの取得失敗：" & key)
                Exit Try
            End If
            ' Convert.ToInt32 throws on text such as "abc" or on a value beyond Int32 range. The
            ' catch then returns False and leaves value as the caller passed it. "12" gives 12 and
            ' True.
            value = Convert.ToInt32(Configuration.ConfigurationManager.AppSettings.Item(key))

            resultStatus = True

        Catch ex As Exception
            LogError("アプリケーション構成ファイルから指定された値を取得時エラー：" & ex.Message)
            resultStatus = False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return resultStatus
    End Function

    ''' <summary>
    ''' 初期登録実行
    ''' </summary>
    ''' <returns>処理結果(True:正常終了)</returns>
    ''' <remarks></remarks>
    Private Function DoRegist() As Boolean
        ' Returns True only when registration asks the launcher to continue and a terminal licence
        ' ID came back. That ID is then stored in _PcLicenceId.
        Dim resultStatus As Boolean = False

        Dim pcLicenceId As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' 初期登録実行 ～ 取得した『端末個別ライセンスＩＤ』保持
            If Not ExecuteInitialRegister(pcLicenceId) Then
                ' Status 0 from the registration module lands here: registration is complete and
                ' the launcher ends without the later steps. So do failure and abort, with the exit
                ' code ExecuteInitialRegister set.
                LogInfo("初期登録完了：後続処理実行せず終了")
                Exit Try
            ElseIf Not String.IsNullOrEmpty(pcLicenceId) Then
                ' Registration reported "continue" and supplied an ID, so the later steps use it
                ' as the terminal licence ID.
                LogInfo("初期登録完了：後続処理実行")
                Me._PcLicenceId = pcLicenceId
                resultStatus = True
            Else
                ' Registration reported "continue" but gave no ID. This is treated as a failure
                ' with message UTL_E20002 and exit code 2.
                LogError("初期登録終了：端末個別ライセンスＩＤ取得失敗")
                messageTitle("UTL_E20002", TITLE_ApplicationStarter)
                Environment.ExitCode = ASStat.Failed
                Exit Try
            End If

            ' Reached only from the branch that stored the ID.
            resultStatus = True

        Catch ex As Exception
            LogError("初期登録実行時エラー：" & ex.Message)
            resultStatus = False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return resultStatus
    End Function

    ''' <summary>
    ''' 初期登録実行
    ''' </summary>
    ''' <param name="returnValue">戻り値『端末個別ライセンスＩＤ』</param>
    ''' <returns>処理結果(True:正常終了/False:異常終了)</returns>
    ''' <remarks></remarks>
    Private Function ExecuteInitialRegister(ByRef returnValue As String) As Boolean
        ' Runs the registration routine by name through methodInvoker and reads its outcome from
        ' hashtable r. Returns True only for status 1 (SuccessedAndContinue). Every other status,
        ' or an exception, returns False.
        Dim resultStatus As Boolean = False
        Dim MethodParameter(2) As Object
        Dim r As Hashtable = New Hashtable()

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' EXITステータス格納用の Hashtable に ExitStatus を設定
            r.Add("ExitStatus", Nothing)
            ' methodInvoker に渡す引数を格納
            MethodParameter(0) = Nothing                                                                 ' 【第１パラメタ】戻り値 (サブルーチンのため戻り値なし)
            MethodParameter(1) = New Object() {_LicenceFilePath}                                         ' 【第２パラメタ】元々の引数 (ライセンスファイル配置パス)
            MethodParameter(2) = r                                                                       ' 【第３パラメタ】EXITステータス格納

            ' Cleared first, so any path that leaves without an ID returns an empty string.
            returnValue = String.Empty

            LogInfo("初期登録実行開始")
            ' 初期登録処理実行
            ' exitStatus = ExecInitialRegister(ByVal licenceFilePath As String)
            methodInvoker("UTL2WC02.DLL", "UTL2WC02.InitialRegister", "ExecInitialRegister", MethodParameter, Nothing)
            ' EXITステータス判定
            '   (0:処理成功, 1:処理成功(後続処理続行), 2:処理失敗, 3:処理中断(初期登録時選択なし))
            Select Case DirectCast(r("ExitStatus"), Integer)
                ' Status 0: registration is complete. The ID is returned, but Exit Try skips the
                ' assignment to True, so the caller stops the launch with exit code 0.
                Case IRStat.Successed
                    LogInfo("初期登録：正常終了")
                    Environment.ExitCode = ASStat.Successed
                    ' DirectCast succeeds only if the module stored a String, or Nothing, under
                    ' "PcLicenceId". Any other type throws and lands in the catch.
                    returnValue = DirectCast(r("PcLicenceId"), String)
                    Exit Try
                ' Status 1 is the only case that falls through to the assignment after the Select.
                Case IRStat.SuccessedAndContinue
                    LogInfo("初期登録：正常終了 (後続処理続行)")
                    Environment.ExitCode = ASStat.SuccessedAndContinue
                    returnValue = DirectCast(r("PcLicenceId"), String)
                    resultStatus = True
                Case IRStat.Failed
                    LogError("初期登録：エラー終了")
                    Environment.ExitCode = ASStat.Failed
                    returnValue = String.Empty
                    Exit Try
                Case IRStat.Aborted
                    LogInfo("初期登録：中断")
                    Environment.ExitCode = ASStat.Aborted
                    returnValue = String.Empty
                    Exit Try
                Case Else
                    LogError("初期登録：予期せぬエラーによる異常終了")
                    Environment.ExitCode = ASStat.Failed
                    returnValue = String.Empty
                    Exit Try
            End Select
            resultStatus = True

        Catch ex As Exception
            ' This catch does not change Environment.ExitCode, so the caller returns whatever exit
            ' code was last set.
            LogError("初期登録起動で予期しない例外エラーが発生しました。【メソッド】" & Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            messageTitle("UTL_E20019", TITLE_ApplicationStarter, "初期登録")
            returnValue = String.Empty
            resultStatus = False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return resultStatus
    End Function

    ''' <summary>
    ''' Returns True when communication succeeded or warned, and in both cases stores the licence ID
    ''' from slot 1. A status reset hands the decision to a new DoRegist. Every other outcome sets
    ''' ASStat.Failed.
    ''' </summary>
    Private Function DoCommunicate() As Boolean
        Dim resultStatus As Boolean = False
        Dim communicatingResult() As Object = Nothing

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' A launch error has already shown UTL_E20019, so only the exit code is set here.
            If Not ExecuteStartingCommunicator(communicatingResult) Then
                Environment.ExitCode = ASStat.Failed
                Exit Try
            End If

            ' Slot 0 must hold a boxed Integer. A value of another type makes DirectCast throw,
            ' which is caught as a failure with exit code 2.
            Select Case DirectCast(communicatingResult(0), Integer)
                Case SCStat.Successed
                    LogInfo("起動時通信：正常終了 (処理続行)")
                    Me._PcLicenceId = DirectCast(communicatingResult(1), String)
                    resultStatus = True
                Case SCStat.Warned
                    LogWarn("起動時通信：警告発生 (処理続行)")
                    Me._PcLicenceId = DirectCast(communicatingResult(1), String)
                    resultStatus = True
                Case SCStat.Failed
                    LogError("起動時通信：エラー発生 (処理中止)")
                    Environment.ExitCode = ASStat.Failed
                    Exit Try
                ' The communicator reported that the terminal's management status was reset, so
                ' the terminal registers again.
                Case SCStat.StatusReset
                    LogInfo("起動時通信：端末管理ステータスがリセット (処理続行)")
                    ' If DoRegist returns False, the exit code it set is kept. On success,
                    ' DoRegist has already replaced _PcLicenceId.
                    If Not DoRegist() Then
                        Exit Try
                    End If
                Case Else
                    LogError("起動時通信エラー")
                    Environment.ExitCode = ASStat.Failed
                    Exit Try
            End Select

            resultStatus = True

        Catch ex As Exception
            LogError("起動時通信実行時エラー：" & ex.Message)
            Environment.ExitCode = ASStat.Failed
            resultStatus = False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return resultStatus
    End Function

    ''' <summary>
    ''' Calls the start-up communicator with the hash ID and returns its two-slot result array,
    ''' status then licence ID. Returns False only if an exception occurs, after showing UTL_E20019.
    ''' </summary>
    Private Function ExecuteStartingCommunicator(ByRef returnValue As Object()) As Boolean
        Dim methodParameter(1) As Object
        ' Defaults are status Int32.MinValue and an empty ID. If the communicator leaves slot 0
        ' unset, DoCommunicate reaches Case Else and fails.
        Dim communicateResult As Object() = {Int32.MinValue, String.Empty}

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' 通信処理に渡す引数を格納
            methodParameter(0) = Me._HashId
            methodParameter(1) = communicateResult

            LogInfo("起動時通信実行開始")
            Using cComm As New StartingCommunicator
                ' The array is a reference type, so the communicator fills the same
                ' communicateResult instance that is returned below.
                cComm.RegistTerminalInformation(Me._HashId, communicateResult)
            End Using
            returnValue = communicateResult

        Catch ex As Exception
            LogError("起動時通信起動エラー：" & ex.Message)
            messageTitle("UTL_E20019", TITLE_ApplicationStarter, "起動時通信")
            Return False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Starts the program-maintenance executable with the terminal licence ID as its only argument.
    ''' Returns False if the setting is missing, the file is absent or the start fails.
    ''' </summary>
    Private Function ExecuteProgramMaintenance() As Boolean
        Dim executablePath As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            ' プログラムメンテナンスフルパス取得
            If Not GetAppSettings("ExecPgMaintePrimary", executablePath) Then
                Throw New Exception("プログラムメンテナンスEXE名取得失敗")
            End If

            ' プロセスの存在確認
            If Not File.Exists(executablePath) Then
                LogError("プログラムメンテナンス機能（UTL3PM01:モジュールリスト取得機能）が見つかりません。【起動対象プロセス情報】" & executablePath)
                ' This case shows its own message box instead of a UTL_E message.
                MessageBox.Show("プログラムメンテナンス機能を構成する一部のモジュールが見つかりません。" & vbCrLf & "サポートセンターへ連絡してください。", "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            Using lProcess As New Process
                With lProcess.StartInfo
                    .FileName = executablePath
                    .Arguments = _PcLicenceId
                    ' UseShellExecute is False, so FileName must name an executable file directly.
                    .UseShellExecute = False
                    .CreateNoWindow = False
                End With
                LogInfo("プログラムメンテナンス実行開始")
                LogDebug("引数：" & _PcLicenceId)
                lProcess.Start()
                ' Waits up to 10 seconds for the new program to become idle for input, without
                ' waiting for it to exit. WaitForInputIdle throws for a program with no message
                ' loop, and the catch then reports failure.
                lProcess.WaitForInputIdle(10000)
            End Using

        Catch ex As Exception
            LogError("プログラムメンテナンス起動時エラー：" & ex.Message)
            messageTitle("UTL_E20019", TITLE_ApplicationStarter, "プログラムメンテナンス")
            Return False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' プログラムメンテナンスモジュール更新
    ''' </summary>
    ''' <returns>処理結果(True:正常終了/False:異常終了)</returns>
    ''' <remarks></remarks>
    Private Function UpdateProgramMaintenanceModules() As Boolean
        ' Starts the updater elevated and does not wait for it. If the updater setting or file is
        ' missing, it runs program maintenance directly and still returns True.
        Dim executablePath As String = String.Empty
        Dim parameterInfo As String = String.Empty
        Dim resultStatus As Boolean = False
        Dim executePgMainte As Boolean = False

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            ' プログラムメンテナンス新バージョンフルパス設定
            If Not GetAppSettings("ExecPgMainteSecondary", executablePath) Then
                LogWarn("プログラムメンテナンス更新EXE名の取得に失敗しました。プログラムメンテナンスモジュールの更新処理はスキップして処理を続行します。")
                resultStatus = True
                executePgMainte = True
                Exit Try
            End If
            ' The configured name is joined to the folder of the running assembly, for example
            ' "<exe folder>\<configured name>".
            executablePath = String.Format("{0}\{1}", Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), executablePath)

            ' プロセスの存在確認
            If Not File.Exists(executablePath) Then
                LogWarn(String.Format("プログラムメンテナンスモジュール更新機能（モジュールダウンロード及び更新機能）が見つかりませんでした。プログラムメンテナンスモジュールの更新処理はスキップして処理を続行します。【起動対象プロセス情報】{0}", executablePath))
                resultStatus = True
                executePgMainte = True
                Exit Try
            End If

            ' プロセス起動に利用するプロセス＆引数の設定
            parameterInfo = String.Format("{0} {1}", _PcLicenceId, FlowControlModule.TempFileName)
            LogDebug("プロセス：" & executablePath)
            LogDebug("引数：" & parameterInfo)
            ' プロセス起動
            LogInfo("プログラムメンテナンスモジュール更新起動開始")
            ' The "runas" verb requests elevation and needs UseShellExecute to be True.
            ' Process.Start returns as soon as the updater is launched.
            Process.Start(New ProcessStartInfo() With {
                    .FileName = executablePath,
                    .Arguments = parameterInfo,
                    .UseShellExecute = True,
                    .CreateNoWindow = False,
                    .Verb = "runas"
                })
            resultStatus = True

        Catch winEx As Win32Exception
            ' Declining the elevation prompt makes Process.Start throw Win32Exception. That
            ' returns False with no message box, and the caller ends with 2.
            LogError("プログラムメンテナンスモジュール更新起動がキャンセルされました。" & winEx.Message)
            resultStatus = False
        Catch ex As Exception
            LogError("プログラムメンテナンスモジュール更新起動時エラー：" & ex.Message)
            messageTitle("UTL_E20019", TITLE_ApplicationStarter, "プログラムメンテナンス更新")
            resultStatus = False
        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        ' Runs only on the two skip paths above. A maintenance failure sets exit code 2 while
        ' resultStatus stays True, so the caller still reaches the closing step and returns 2.
        If executePgMainte Then
            LogInfo("プログラムメンテナンスモジュールの更新処理をスキップしてプログラムメンテナンス処理（UTL3PM01）を続行します。")
            If Not ExecuteProgramMaintenance() Then
                LogError("プログラムメンテナンス実行：失敗")
                Environment.ExitCode = ASStat.Failed
            End If
            LogInfo("プログラムメンテナンス実行：成功")
        End If

        Return resultStatus
    End Function

    ''' <summary>
    ''' Runs the data-centre changer, which sits next to the launcher, and waits for it to exit.
    ''' Returns True only when its exit code is 0.
    ''' </summary>
    Private Function ExecuteConfigChanger(ByVal nextDcType As SorryStatusCheck.DCType) As Boolean
        Dim resultStatus As Boolean = False
        Dim executablePath As String = String.Empty
        Dim dcTypeString As String = String.Empty
        Dim rtProc As Int32 = 1

        Try
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            '--------------------------------------------
            '1.接続先データセンター切替・アプリケーションフルパス取得
            '--------------------------------------------
            If Not GetAppSettings("ExecConfigChanger", executablePath) Then
                Throw New Exception("接続先切替アプリケーションEXE名取得失敗")
            End If

            ' As with the updater, the configured name is resolved relative to the launcher's own
            ' folder, not the current directory.
            executablePath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\" & executablePath

            ' Any DCType other than Primary or Secondary is sent as "Primary".
            Select Case nextDcType
                Case SorryStatusCheck.DCType.Primary
                    dcTypeString = "Primary"
                Case SorryStatusCheck.DCType.Secondary
                    dcTypeString = "Secondary"
                Case Else
                    dcTypeString = "Primary"
            End Select

            LogDebug("    起動アプリケーション：" & executablePath)
            LogDebug("    引数：" & dcTypeString)

            ' This blocks until the changer exits, so the start-up sequence pauses while it runs.
            Dim proc As Process = Process.Start(executablePath, dcTypeString)
            proc.WaitForExit()

            rtProc = proc.ExitCode
            proc.Dispose()

            LogInfo("接続先切替アプリケーションRC：" & rtProc)

            '--------------------------------------------
            ' 接続先データセンター切り替えアプリからのRC(0:Normal End 以外)をエラーに。
            '--------------------------------------------
            If rtProc = 0 Then
                ' Any non-zero exit code leaves resultStatus False, so StartApplication returns 2.
                resultStatus = True
            End If

        Catch ex As Exception
            resultStatus = False
            LogError("接続先切替アプリケーション起動時エラー：" & ex.Message)
            messageTitle("UTL_E20019", TITLE_ApplicationStarter, "接続先切替アプリケーション")
            ' An exception, such as a missing executable, shows UTL_E20019 and returns False.
            Return False

        Finally
            LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return resultStatus

    End Function

    ''' <summary>
    ''' Opens the splash titled with _AppName, unless it is already open.
    ''' </summary>
    Private Sub SplashShow()
        If Not IsSplashShowing Then

            Try
                LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
                SplashForm.Text = _AppName
                SplashForm.Show()
                IsSplashShowing = True
                ' DoEvents lets the splash paint before the caller continues blocking start-up
                ' work.
                Application.DoEvents()
            Catch ex As Exception
                LogError("スプラッシュ画面表示時エラー：" & ex.Message)
            Finally
                LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Closes the splash. A non-zero sleepTime first pumps messages and keeps the splash visible
    ''' for that many milliseconds, for example 3000 for 3 seconds.
    ''' </summary>
    Private Sub SplashHide(Optional ByVal sleepTime As Integer = 0)
        If IsSplashShowing Then

            Try
                LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
                ' With a delay, messages are pumped before sleeping so the splash is drawn during
                ' the pause. Without one, they are pumped after Close so the window is gone before
                ' any dialog appears.
                If sleepTime <> 0 Then
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(sleepTime)
                    SplashForm.Close()
                Else
                    SplashForm.Close()
                    Application.DoEvents()
                End If
                IsSplashShowing = False
            Catch ex As Exception
                LogError("スプラッシュ画面非表示時エラー：" & ex.Message)
            Finally
                LogDebug(Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The log helpers tag each line with this class's namespace and the current user_kanriUserId,
    ''' which Main sets to a placeholder. Logs written before Logger.Configure in Main go through
    ''' the same path.
    ''' </summary>
    Private Sub LogDebug(ByVal message As String)
        Logger.AppLog.Debug(Me.GetType.Namespace, _ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    Private Sub LogError(ByVal message As String)
        Logger.AppLog.Error(Me.GetType.Namespace, _ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    Private Sub LogInfo(ByVal message As String)
        Logger.AppLog.Info(Me.GetType.Namespace, _ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    Private Sub LogWarn(ByVal message As String)
        Logger.AppLog.Warn(Me.GetType.Namespace, _ActiveKanriInfo.Item("user_kanriUserId"), message)
    End Sub

    ''' <summary>
    ''' 表示色設定値で各画面で使用するカラーIDを設定する。
    ''' </summary>
    ''' <param name="ini_kanriInfo">管理情報</param>
    ''' <remarks></remarks>
    Private Shared Sub SetDisplayColor(ByVal ini_kanriInfo As Hashtable)
        ' Loads the colour setting stored for the given user ID and applies it to DisplayColor.
        ' user_kanriUserId must be present, or ToString throws.
        Dim configStr As String = String.Empty

        ' ConfigWriter must be initialised with these five config values before Read is called on
        ' the next line.
        ConfigWriter.Initialize(SuperForm.getConfigStr("LocalConfig"), SuperForm.getConfigStr("UTL_DisplayColor.xml"), SuperForm.getConfigStr("CONF_ROOT"), SuperForm.getConfigStr("DisplayColor"), SuperForm.getConfigStr("ColorPattern"))
        configStr = ConfigWriter.Read(ini_kanriInfo("user_kanriUserId").ToString())

        DisplayColor.SetDisplayColor(ini_kanriInfo("user_kanriUserId").ToString(), configStr)
    End Sub

    Private Sub ApplicationStarter_Load(ByVal sender As System.Object, _
                                            ByVal e As System.EventArgs) _
                                Handles MyBase.Load

    End Sub
End Class
