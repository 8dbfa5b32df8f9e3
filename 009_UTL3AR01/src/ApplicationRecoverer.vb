' Runs a Windows Forms dialog for one of two modes. With "startmenu" it repairs an installation by
' deleting the files placed by program maintenance. With "uninstall" it deletes those files and
' the data folders, then updates the terminal record and resets the per-terminal licence ID
' through database queries. Main normalizes the argument, sets up logging and colours, and calls
' StartApplication, which blocks a second running copy and, for uninstall, checks the Sorry status
' and may run the connection switcher before opening the dialog. Load starts the chosen mode, F8
' moves through the tab pages like a wizard, and the Selected handler fills each page as it
' becomes current. Outcomes travel through Environment.ExitCode using ARStat values, with
' Int32.MinValue meaning nothing decided yet, and FormClosing reads that code and
' _IsCompletedAllProcess to decide whether to ask before closing.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports System.Xml
Imports System.Text
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Management

''' <summary>
''' Derives from SuperDialog. One instance, taken in Main, carries all the state below between Main,
''' the form events and the helper methods, so fields must be filled in the order Main and Load fill
''' them.
''' </summary>
Public Class ApplicationRecoverer
    Inherits SuperDialog

#Region " Field "

    ' ターミナル起動用 Read-Only フィールド
    Private _AppName As String = String.Empty
    ''' <summary>
    ''' Filled by GetAppSettings with the LOG_CONFIG setting in Main. When that setting is missing
    ''' or empty, Main passes CS_LOG_CONFIG on to the logger instead.
    ''' </summary>
    Private _LogConfig As String = String.Empty

    ' 管理情報を保持する ReadOnly フィールド
    Private _ActiveKanriInfo As New Hashtable
    ''' <summary>
    ''' Handed to Logger.Configure in Main, so both entries (the log folder under the user's
    ''' ApplicationData and the LOG_CONFIG value) must be in place before that call.
    ''' _ActiveKanriInfo, just above, holds the user, company and action entries that Main fills;
    ''' every DataAccessor built here, the Log* wrappers and SetDisplayColor read it.
    ''' </summary>
    Private _EnvVars As New Hashtable

    ' 各種ステータス保持フィールド
    Private _NowScreenId As String = SID_NewLoad
    ''' <summary>
    ''' Set to True once a flow has ended on purpose (repair result shown, uninstall finished, or
    ''' reset failure acknowledged). FormClosing then lets the close through without reading the
    ''' exit code or asking the user.
    ''' </summary>
    Private _IsCompletedAllProcess As Boolean = False
    ''' <summary>
    ''' When False, an unfinished close is accepted as Aborted without the exit question.
    ''' </summary>
    Private _IsNeedExitConfirmation As Boolean = True
    ''' <summary>
    ''' Holds the first command-line argument with '/' and '-' removed and lower-cased. Only
    ''' C_ARGUMENT_RECOVERY and C_ARGUMENT_UNINSTALL let the run continue, and Load,
    ''' StartApplication and DeleteModules branch on it.
    ''' </summary>
    Private _OperationMode As String = String.Empty

    ' 削除失敗ファイル一覧
    Private _DeleteFailureList As New ArrayList

    ' 端末個別ライセンスＩＤリセットに必要なパラメータ
    Private _LicenceFilePath As String = String.Empty
    ''' <summary>
    ''' _LicenceFilePath, this field and the next are filled in order: licence file path, then hash
    ''' ID read from that file, then the per-terminal licence ID looked up by hash ID.
    ''' UpdatePcKanriJyouhou and ResetPcLicenceId send them to the database, so all three must be
    ''' filled before either runs. The three info fields below are filled by UpdatePcKanriJyouhou
    ''' itself.
    ''' </summary>
    Private _HashId As String = String.Empty
    Private _PcLicenceId As String = String.Empty
    Private _OsInfo As String = String.Empty
    Private _DotNetInfo As String = String.Empty
    Private _DranolixInfo As String = String.Empty

#End Region

#Region " ColorFiled "

#End Region

#Region " メソッドの定数値 "

#End Region

#Region " 各種定数値 "

    ' アプリケーション名・ログ設定の既定値
    Private Const CS_APP_NAME As String = "CASH RADAR PBシステム"
    ''' <summary>
    ''' Passed on as the LOG_CONFIG value when app.config has no such entry or an empty one.
    ''' </summary>
    Private Const CS_LOG_CONFIG As String = "common"

    ' フォームタイトル
    Private TITLE_ApplicationRecoverer As String = CS_APP_NAME
    ''' <summary>
    ''' Not Const because Main replaces both with a mode title before the form loads.
    ''' TITLE_ApplicationRecoverer becomes the form text in InitializeCommonData, and TITLE_DIALOG
    ''' is the caption passed to every messageTitle call.
    ''' </summary>
    Private TITLE_DIALOG As String = CS_APP_NAME

    ' 起動モード
    Private Const C_ARGUMENT_RECOVERY As String = "startmenu"
    ''' <summary>
    ''' Compared with the normalized argument, so '/Uninstall', '-uninstall' and 'UNINSTALL' all
    ''' select this mode.
    ''' </summary>
    Private Const C_ARGUMENT_UNINSTALL As String = "uninstall"

    ' 起動ステータス
    Private Enum ARStat
        ''' <summary>
        ''' The values double as process exit codes through Environment.ExitCode. Some places write
        ''' bare numbers instead (1, 2, 3, 11 and 12 stand for SuccessedWithCondition, Failed,
        ''' Aborted, UpdateFailed and ResetFailed), so the numbering has to stay as it is.
        ''' </summary>
        Successed = 0
        SuccessedWithCondition = 1
        Failed = 2
        Aborted = 3
        ExecutedMultiple = 4
        IllegalArgument = 5
        NotInstalled = 6
        CantGetLicenceFile = 7
        CantGetHashId = 8
        CantGetPcLicenceId = 9
        CantGetPcKanriStatus = 10
        UpdateFailed = 11
        ResetFailed = 12
        Sorry = 13
    End Enum

    ' 端末ステータス
    Private Enum PCStat
        Registered = 0
        Unregistered = 1
        Suspended = 2
        Canceled = 3
        Reset = 4
    End Enum

    ' 表示部タブ
    Private Enum TabAR
        ''' <summary>
        ''' Indexes match the tab pages of tabApplicationRecoverer one for one. SetButtonStatus
        ''' takes these members while the Selected handler and tsbF8_Click test the raw
        ''' SelectedIndex numbers, so the page order and this order must stay aligned.
        ''' </summary>
        RecoverySetsumei = 0
        RecoveryComplete = 1
        UninstallFailed = 2
        ResetPcLicenceIdFailed = 3
        Dummy = 4
    End Enum

    ' レジストリキー
    Private Const REG_DOTNET_SETUP_10 As String = "SOFTWARE\Microsoft\NET Framework Setup\Full\v1.0.3705\1041\Microsoft .NET Framework Full v1.0.3705 (1041)"
    ''' <summary>
    ''' REG_DOTNET_SETUP_10 and the two Active Setup keys below are read only for the 1.0 step of
    ''' GetDotNetFrameworkInformation. That step looks values up with REG_DOTNET_INSTALL and
    ''' REG_DOTNET_VERSION, which hold the same text as the _10 names.
    ''' </summary>
    Private Const REG_DOTNET_INSTALL_10 As String = "Install"
    Private Const REG_DOTNET_VERSION_10 As String = "Version"
    Private Const REG_DOTNET_SP_10 As String = "SP"
    Private Const REG_DOTNET_SP_10_A As String = "SOFTWARE\Microsoft\Active Setup\Installed Components\{78705f0d-e8db-4b2d-8193-982bdda15ecd}"
    Private Const REG_DOTNET_SP_10_B As String = "SOFTWARE\Microsoft\Active Setup\Installed Components\{FDC11A6F-17D1-48f9-9EA3-9051954BAA24}"
    ''' <summary>
    ''' Ends in '\' because GetDotNetFrameworkInformation appends each subkey name straight onto it,
    ''' e.g. this constant followed by 'v2.0.50727'.
    ''' </summary>
    Private Const REG_DOTNET_SETUP As String = "SOFTWARE\Microsoft\NET Framework Setup\NDP\"
    Private Const REG_DOTNET_INSTALL As String = "Install"
    Private Const REG_DOTNET_VERSION As String = "Version"
    Private Const REG_DOTNET_SP As String = "SP"

    ' 表示部用シートＩＤ定数値
    Private Const SID_NewLoad As String = "UTL3AR0100"
    ''' <summary>
    ''' Screen IDs stored in _NowScreenId by the Selected handler as each page is shown. SID_NewLoad
    ''' is the value before any page has been shown.
    ''' </summary>
    Private Const SID_RecoverySetsumei As String = "UTL3AR0101"
    Private Const SID_RecoveryComplete As String = "UTL3AR0102"
    Private Const SID_UninstallFailed As String = "UTL3AR0103"
    Private Const SID_ResetPcLicenceIdFailed As String = "UTL3AR0104"
    Private Const SID_Dummy As String = "UTL3AR0199"

    ' 表示部用タイトル定数値
    Private Const TITLE_RecoverySetsumei As String = "修復インストール > 説明"
    ''' <summary>
    ''' Page titles that the Selected handler writes into the form text, replacing the mode title
    ''' set by InitializeCommonData.
    ''' </summary>
    Private Const TITLE_RecoveryComplete As String = "修復インストール > 完了"
    Private Const TITLE_UninstallFailed As String = "アンインストール > ファイル削除"
    Private Const TITLE_ResetPcLicenceIdFailed As String = "アンインストール > 端末個別ライセンスＩＤリセット"
    Private Const TITLE_Dummy As String = "修復インストール／アンインストール"

#End Region

#Region " プロパティ "

    ' スプラッシュ画面の表示状況
    Private _IsSplashShowing As Boolean = False
    ''' <summary>
    ''' Guards SplashShow and SplashHide so each acts only on a change of state. Calling either
    ''' twice in a row does nothing the second time, which lets StartApplication and Main call
    ''' SplashHide on every exit path.
    ''' </summary>
    Private Property IsSplashShowing() As Boolean
        Get
            Return _IsSplashShowing
        End Get
        Set(ByVal value As Boolean)
            _IsSplashShowing = value
        End Set
    End Property

#End Region

#Region "クラスのメイン"
    ''' <summary>
    ''' メインルーチン
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Main()
        ' Main is Shared, so every field below is reached through this one form instance. The same
        ' instance is shown later by StartApplication, so the mode, titles and user entries set
        ' here are what the form events see.
        Dim myApp As ApplicationRecoverer = ApplicationRecoverer

        ' Environment.ExitCode starts at Int32.MinValue, a value no ARStat member has, so later
        ' code can tell 'no result yet' from a real result. UninstallApplication and tsbF8_Click
        ' turn a remaining MinValue into 0 at the end of a successful uninstall.
        Try

            '================================
            ' リターンコードの初期化
            '================================
            Environment.ExitCode = Int32.MinValue

            '======================================
            ' ログファイル出力有りのプロパティ設定
            '======================================
            'ユーザー情報
            myApp._ActiveKanriInfo("com_licenceId") = "未取得"
            ' These placeholder entries must exist before SetDisplayColor and the Log* wrappers
            ' run. SetDisplayColor calls ToString on user_kanriUserId, and the wrappers pass it
            ' with every message.
            myApp._ActiveKanriInfo("user_kanriUserId") = "未ログイン"
            myApp._ActiveKanriInfo("user_kokyakuCd") = "未ログイン"

            '会社情報
            myApp._ActiveKanriInfo("kaisha_kokyakuCd") = String.Empty
            myApp._ActiveKanriInfo("kaisha_siteaddress") = String.Empty

            '処理(Action)情報
            myApp._ActiveKanriInfo("active_appId") = "UTL3AR01"

            '==================================
            ' Log4Net初期設定有りの時
            '==================================
            ' エラーログ出力先(ApplicationData下に設定する)
            myApp._EnvVars("DRANOLIX_Logfile_SavePath") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            ' The GetAppSettings call both tests for and fills _LogConfig. With LOG_CONFIG absent
            ' or empty it returns False and the entry becomes CS_LOG_CONFIG ('common').
            myApp._EnvVars("DRANOLIX_LICENSE_ID") = IIf(myApp.GetAppSettings("LOG_CONFIG", myApp._LogConfig), myApp._LogConfig, CS_LOG_CONFIG)

            'ログファイル出力初期化処理
            Logger.Configure(myApp._EnvVars)

            'ログファイル出力開始
            myApp.LogInfo("ログ初期化完了・ログ出力開始")

            '==================================
            ' アプリケーション情報出力処理（基本情報）
            '==================================
            myApp.LogInfo(myApp.GetType().Namespace & "：開始")
            myApp.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '==================================
            ' タイトルバー用のアプリケーション名を取得
            '==================================
            If Not String.IsNullOrEmpty(SuperForm.getConfigStr("Shouhinmei")) Then
                ' The product name only feeds the splash-screen caption in SplashShow. When the
                ' setting is empty, the built-in default is used and a warning is logged.
                myApp._AppName = SuperForm.getConfigStr("Shouhinmei").ToString
            Else
                myApp._AppName = CS_APP_NAME

                ' renvofen.configから商品名が取得できない場合は出力してデフォルト値を使用
                myApp.LogWarn("renvofen.config から商品名取得失敗のためデフォルト値を使用：" & myApp._AppName)
            End If

            '==================================
            ' 起動引数によって違う処理をする場合
            '==================================
            Dim cmds() As String = Environment.GetCommandLineArgs
            ' GetCommandLineArgs puts the program path at index 0, so the mode is index 1 and
            ' further arguments are not read. With no argument _OperationMode stays empty and
            ' fails the check below.
            If cmds.Count > 1 Then
                ' Every '/' and '-' is removed, not only a leading one, and the text is then
                ' lower-cased: '/StartMenu' becomes 'startmenu'.
                myApp._OperationMode = cmds(1).Replace("/", String.Empty).Replace("-", String.Empty).ToLower
                myApp.LogDebug("起動引数：" & myApp._OperationMode)
            End If

            ' Any other value ends the process with IllegalArgument (5) before colours are loaded
            ' or the form is created.
            If Not myApp._OperationMode = C_ARGUMENT_RECOVERY AndAlso _
               Not myApp._OperationMode = C_ARGUMENT_UNINSTALL Then
                myApp.LogError("起動引数不正：" & myApp._OperationMode)

                ' 異常終了
                Environment.ExitCode = ARStat.IllegalArgument
                Environment.Exit(Environment.ExitCode)
                Exit Try
            Else
                myApp.LogInfo("起動引数取得：成功：" & myApp._OperationMode)

                ' 起動引数毎にフォームタイトルを変更する。
                Select Case myApp._OperationMode
                    ' The mode title stays in the form caption until the first page is selected,
                    ' and is the caption of every message box for the whole run.
                    Case C_ARGUMENT_RECOVERY
                        myApp.TITLE_ApplicationRecoverer = "修復インストール"
                        myApp.TITLE_DIALOG = "修復インストール"
                    Case C_ARGUMENT_UNINSTALL
                        myApp.TITLE_ApplicationRecoverer = "アンインストール"
                        myApp.TITLE_DIALOG = "アンインストール"
                    Case Else
                        myApp.TITLE_ApplicationRecoverer = CS_APP_NAME
                        myApp.TITLE_DIALOG = CS_APP_NAME
                End Select

            End If

            ' 一括設定ファイル読込
            SetDisplayColor(myApp._ActiveKanriInfo)

            ' アプリケーション起動
            Environment.ExitCode = myApp.StartApplication()

            ' アンインストールの場合は例外的にリターンコードをチェックせずに終了コードを強制的に 0 とする
            If myApp._OperationMode = C_ARGUMENT_UNINSTALL AndAlso _
               Not Environment.ExitCode = 0 Then
                ' For uninstall a non-zero result is reported to the OS as 0. Example: the user
                ' closes the uninstall and answers yes, so ExitCode is 3; the warning names it
                ' 'Aborted' through Enum.GetName, and the code then becomes 0.
                Logger.AppLog.Warn("UTL3AR01", _
                                   "未ログイン", _
                                   String.Format("アンインストール時の端末個別ライセンスIDのリセット処理又はモジュール削除に失敗しましたが、アンインストールを続行します。【終了ステータスコード：{0}】", _
                                                  System.Enum.GetName(GetType(ARStat), Environment.ExitCode)))
                Environment.ExitCode = 0
            End If

            ' Ends the process with the code chosen above once the dialog has returned.
            Environment.Exit(Environment.ExitCode)
        Catch ex As Exception
            ' Exceptions from logging setup, colour loading or StartApplication arrive here, and
            ' the message box shows the exception text to the user.
            ApplicationRecoverer.LogError("修復インストール Main() 起動時エラー：" & ex.Message)
            MessageBox.Show("アプリケーションの起動に失敗しました。" & vbCrLf & _
                            "[" & ex.Message & "]", "システムエラー", MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            ' Uninstall again reports 0 even on an unexpected error, while repair reports Failed
            ' (2).
            If myApp._OperationMode = C_ARGUMENT_UNINSTALL Then
                Environment.ExitCode = 0
            Else
                Environment.ExitCode = 2
            End If
            Application.Exit()
        Finally
            ' Hides a splash screen still shown after a failure. When none is showing, SplashHide
            ' does nothing, including its three-second wait.
            myApp.SplashHide(3000)
            Logger.AppLog.Info("UTL3AR01", "未ログイン", "Main：終了")
        End Try

        myApp = Nothing
    End Sub

    ''' <summary>
    ''' アプリケーション開始処理
    ''' </summary>
    ''' <returns>Int32 リターンコード（0:成功、1:一部の処理は成功（アンインストールのみ）、2:エラー）</returns>
    ''' <remarks>
    ''' アプリケーション開始処理（多重起動、メンテナンス状態のチェック、ダイアログの表示）
    ''' </remarks>
    Private Function StartApplication() As Int32

        ' Starts True so that, unless IsSorryStatus writes False into it, the run is treated as
        ' under maintenance and stops. Repair skips this block and runs the same check later, in
        ' tsbF8_Click when page 0 is confirmed.
        Dim blnIsSorryStatus As Boolean = True

        Try
            '多重起動チェックを行う
            If ProcessCheck.IsMultipleExecuted Then
                '多重起動されていた場合
                LogError("多重起動チェック：失敗／既にアプリケーションが起動中です。起動を中止します。")
                messageTitle("UTL_E20001", TITLE_DIALOG)
                ' The code is returned before ShowDialog, so the form is never shown and neither
                ' Load nor FormClosing runs in this case.
                Environment.ExitCode = ARStat.ExecutedMultiple
                Return Environment.ExitCode
            Else
                LogInfo("多重起動チェック：成功")
            End If

            '再インストール以外の場合
            If _OperationMode = C_ARGUMENT_UNINSTALL Then

                ' スプラッシュ画面表示
                SplashShow()

                '=================================================
                ' Sorry 判定
                If SorryStatusCheck.IsSorryStatus(blnIsSorryStatus) Then
                    ' A True return from IsSorryStatus is treated as the check itself failing. The
                    ' result is Failed (2), and the dialog never opens.
                    LogError("Sorry チェック：失敗")
                    messageTitle("UTL_E20026", TITLE_DIALOG)
                    Environment.ExitCode = ARStat.Failed
                    Return Environment.ExitCode
                Else
                    ' With the check working, the ByRef flag says whether the server side is in
                    ' maintenance. That case ends with Sorry (13) and no dialog.
                    If blnIsSorryStatus Then
                        SplashHide()
                        LogInfo("システムメンテナンス中のためWEBサーバへの接続不可")
                        messageTitle("UTL_E20027", TITLE_DIALOG)
                        Environment.ExitCode = ARStat.Sorry
                        Return Environment.ExitCode
                    Else
                        LogInfo("Sorry チェック：成功")

                        '接続先切替処理
                        If SorryStatusCheck.IsNeedDcTypeChange Then
                            ' The splash is hidden, after its three-second wait, while the
                            ' switcher runs, and shown again once the switcher returns 0. Any
                            ' other result, or a launch error, stops the run with Failed (2).
                            LogInfo("接続先データセンターの切替が必要と判断されました。")
                            SplashHide(3000)

                            If Not ExecuteConfigChanger(SorryStatusCheck.ThisTimeDcType) Then
                                '接続先切替アプリケーション起動エラーの場合
                                LogError("接続先データセンターの切替：失敗")
                                Environment.ExitCode = ARStat.Failed
                                Return Environment.ExitCode
                            Else
                                SplashShow()
                                LogInfo("接続先データセンターの切替：成功")
                            End If
                        End If

                        ' スプラッシュ画面を閉じる
                        SplashHide(3000)
                    End If
                End If
            End If

            ' モード毎のの処理を開始
            ShowDialog()

            ' ShowDialog blocks until the form closes. By then Load, the F8 steps and FormClosing
            ' have written the final Environment.ExitCode, which is returned unchanged.
            Return Environment.ExitCode

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
            ' Rethrown so that Main's handler shows the error box and sets the exit code that
            ' depends on the mode.
            Throw ex
        Finally
            ' Runs on every exit, the early returns included, so no splash outlives this method.
            SplashHide(3000)
        End Try


    End Function
#End Region

    '============================================================================================
    '　フォーム処理
    '============================================================================================
#Region "[ フォーム イベント ]"

#Region "修復インストール／アンインストール Form Load"
    ''' <summary>
    ''' 修復インストール／アンインストール Form Load
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ApplicationRecoverer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim _errorMessage As String = String.Empty

        Try
            LogInfo("FormLoadイベント：開始")

            '（ＮＭＣ共通）タイトル、背景色などの初期化
            InitializeCommonData()

            '（ＮＭＣ共通）ボタン画像設定
            SetImage(tsbEsc, IMG_ESC)
            SetImage(tsbF1, IMG_F1)
            SetImage(tsbF8, IMG_F8)

            ' 起動モード毎の初期処理と処理開始
            Select Case _OperationMode
                ' Repair only prepares and shows the description page here; the deletion waits for
                ' the user to press F8 on page 0.
                Case C_ARGUMENT_RECOVERY

                    ' 修復インストール起動モード時は初期表示
                    '修復インストール初期表示処理
                    RecoveryApplication()

                ' Uninstall starts working at once. The three licence values are gathered in
                ' order, each step needing the previous one, and a failure closes the form with
                ' its own ARStat code.
                Case C_ARGUMENT_UNINSTALL

                    ' アンインストール起動モード時は端末個別ライセンスＩＤの取得まで実施して初期表示
                    ' ※ 端末個別ライセンスＩＤが取れない場合はアンインストール処理に似鼻死
                    ' アンインストール処理
                    ' ライセンスファイル配置パス取得
                    If Not LicenceUtil.GetLicenceFilePath(_LicenceFilePath) Then
                        ' 取得失敗はエラー終了
                        LogError("ライセンスファイル配置パス取得：失敗")

                        Environment.ExitCode = ARStat.CantGetLicenceFile
                        ' Close inside Load raises FormClosing. Because _IsCompletedAllProcess is
                        ' still False and the code is one of its listed error codes, the form
                        ' closes without the exit question.
                        Close()
                        Exit Sub
                    End If

                    LogInfo("ライセンスファイル配置パス取得：成功")

                    ' ライセンス.licからハッシュＩＤ取得
                    If Not LicenceUtil.GetHashId(_LicenceFilePath, _HashId) Then
                        LogError("ハッシュＩＤ取得：失敗")

                        Environment.ExitCode = ARStat.CantGetHashId
                        Close()
                        Exit Sub
                    End If

                    LogInfo("ハッシュＩＤ取得：成功")

                    ' ハッシュＩＤから端末個別ライセンスＩＤ取得
                    If Not GetPcLicenceId(_HashId, _PcLicenceId) Then
                        LogError("端末個別ライセンスＩＤ取得：失敗")

                        Environment.ExitCode = ARStat.CantGetPcLicenceId
                        Close()
                        Exit Sub
                    End If

                    LogInfo("端末個別ライセンスＩＤ取得：成功")

                    ' 端末個別ライセンスＩＤが２件以上又は０件の場合は、エラー終了
                    ' アンインストール処理へ
                    UninstallApplication()

                ' IllegalArgument (5) is one of the codes that FormClosing accepts without asking.
                Case Else
                    ' 他の起動モードの場合は、エラー終了
                    LogError("起動引数不正")
                    Environment.ExitCode = ARStat.IllegalArgument
                    Close()
                    Exit Sub
            End Select

        Catch ex As Exception
            LogError("修復インストール／アンインストール開始時エラー：" & ex.Message)
            ' An unexpected error records Failed (2) but leaves the form open. Since 2 is not one
            ' of FormClosing's listed codes, closing later brings up the exit question.
            Environment.ExitCode = 2
        Finally
            LogInfo("FormLoadイベント：終了")
        End Try

    End Sub
#End Region

#Region "修復インストール／アンインストール Form KeyDown"
    ''' <summary>
    ''' 修復インストール／アンインストール Form KeyDown
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ApplicationRecoverer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' Each key acts only when SetButtonStatus has enabled the matching button, so hidden
            ' buttons cannot be reached from the keyboard either. PerformClick runs the same Click
            ' handler as a mouse click.
            Select Case e.KeyCode
                Case Keys.Escape
                    If tsbEsc.Enabled = True Then
                        tsbEsc.PerformClick()
                    End If
                Case Keys.F1
                    If tsbF1.Enabled = True Then
                        tsbF1.PerformClick()
                    End If
                Case Keys.F8
                    If tsbF8.Enabled = True Then
                        tsbF8.PerformClick()
                    End If
            End Select

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub

    ''' <summary>
    ''' キー入力にて操作不能としたいキーがある場合に使用
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Windows.Formsの仕様を上書きすることに注意すること。
    ''' </remarks>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' False means 'not handled here', which lets the key go on to the focused control as
        ' usual.
        Dim ret As Boolean = False
        Try
            ' Masking with Keys.KeyCode drops the Ctrl, Shift and Alt bits, so Tab and Ctrl+Tab
            ' both land in the first case. The Ctrl state is then read from the live keyboard
            ' through My.Computer.Keyboard.
            Select Case keyData And Keys.KeyCode
                ' Plain Tab or M leaves ret False without consulting the base class, so the key
                ' still reaches the focused control as ordinary input.
                Case Keys.Tab, Keys.M
                    ' Window の丸印(Button)をタブページ移動用に操作する場合はここにコードを記載して
                    ' 処理を無効化する
                    If My.Computer.Keyboard.CtrlKeyDown Then
                        LogDebug("タブページ移動用のショートカットキー入力を無視")
                        ' Returning True consumes Ctrl+Tab and Ctrl+M. Ctrl+Tab is the standard
                        ' TabControl shortcut for the next page, so this keeps the keyboard from
                        ' moving between the wizard pages.
                        ret = True
                    End If
                Case Else
                    ' 上記以外の場合は通常のショートカットキー処理とする
                    ret = MyBase.ProcessCmdKey(msg, keyData)
            End Select
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        End Try

        Return ret
    End Function

#End Region

#Region "閉じるボタン Click"
    ''' <summary>
    ''' 閉じるボタン Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEsc.Click
        Try
            LogInfo("ESC終了ボタン押下：開始")
            ' Marks the run as Aborted (3) before closing. FormClosing then reaches its Case Else
            ' and asks; on No it cancels the close, and the code stays 3 until a later step
            ' overwrites it.
            Environment.ExitCode = 3
            Close()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogInfo("ESC終了ボタン押下：終了")
        End Try

    End Sub
#End Region

#Region "ヘルプボタン Click"
    ''' <summary>
    ''' ヘルプボタン Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbF1.Click
        Try
            LogInfo("F1ヘルプボタン押下：開始")
            ShowDRANOLIXHelp()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogInfo("F1ヘルプボタン押下：終了")
        End Try
    End Sub
#End Region

#Region "（タイトルバー）次へボタン Click"
    ''' <summary>
    ''' （タイトルバー）次へボタン Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbF8.Click
        ' Collects deletion failures for the repair step. It replaces _DeleteFailureList only when
        ' DeleteModules reports failure.
        Dim alFailureList As New ArrayList
        ' Starts True for the same reason as in StartApplication: unless IsSorryStatus clears it,
        ' this step stops as under maintenance.
        Dim blnIsMaintenance As Boolean = True

        Try
            LogInfo("F8ボタン押下：開始")
            ' The current page says which wizard step F8 completes. Pages are numbered as in
            ' TabAR.
            Select Case tabApplicationRecoverer.SelectedIndex
                ' Page 0 holds the repair description. F8 here performs the repair: maintenance
                ' check, then the three licence values, then deletion.
                Case 0

                    '==================================
                    ' 以下は修復インストールの場合に実行
                    ' アンインストールの場合は前のステップで実行されている
                    '==================================
                    '------------------------------------------
                    ' メンテナンス状態か否かを取得する処理を実行
                    '   メンテナンス中の場合は処理を中断
                    '------------------------------------------
                    If SorryStatusCheck.IsSorryStatus(blnIsMaintenance) Then
                        LogError("Sorry チェック：失敗")
                        messageTitle("UTL_E20026", TITLE_DIALOG)
                        Exit Sub
                    Else
                        If blnIsMaintenance Then
                            LogInfo("システムメンテナンス中のためWEBサーバへの接続不可")
                            messageTitle("UTL_E20027", TITLE_DIALOG)
                            Exit Sub
                        Else
                            LogInfo("Sorry チェック：成功")
                        End If
                    End If

                    ' 端末個別ライセンスＩＤリセット用のパラメータを利取得
                    ' ライセンスファイル配置パス取得
                    If Not LicenceUtil.GetLicenceFilePath(_LicenceFilePath) Then
                        ' 取得失敗はエラー終了
                        LogError("ライセンスファイル配置パス取得：失敗")

                        '（ＮＭＣ共通）エラーメッセージ取得
                        messageTitle("UTL_E20021", TITLE_DIALOG, "端末個別ライセンスID")
                        ' Each licence failure shows the message and leaves the user on page 0, so
                        ' pressing F8 again retries from the Sorry check.
                        Exit Select
                    End If

                    LogInfo("ライセンスファイル配置パス取得：成功")

                    ' ライセンス.licからハッシュＩＤ取得
                    If Not LicenceUtil.GetHashId(_LicenceFilePath, _HashId) Then
                        LogError("ハッシュＩＤ取得：失敗")

                        '（ＮＭＣ共通）エラーメッセージ取得
                        messageTitle("UTL_E20021", TITLE_DIALOG, "端末個別ライセンスID")
                        Exit Select
                    End If

                    LogInfo("ハッシュＩＤ取得：成功")

                    ' ハッシュＩＤから端末個別ライセンスＩＤ取得
                    If Not GetPcLicenceId(_HashId, _PcLicenceId) Then
                        LogError("端末個別ライセンスＩＤ取得：失敗")

                        '（ＮＭＣ共通）エラーメッセージ取得
                        messageTitle("UTL_E20021", TITLE_DIALOG, "端末個別ライセンスID")
                        Exit Select
                    End If

                    LogInfo("端末個別ライセンスＩＤ取得：成功")

                    '==================================
                    ' モジュールの削除及びディレクトリの削除を実行
                    ' メンテナンスのファイル削除
                    '==================================
                    If Not DeleteModules(alFailureList) Then
                        '全体の処理は続行するが失敗した場合はOS のリターンコードを設定して内部処理に失敗した事が分かるようにする。
                        Environment.ExitCode = 1
                        ' SuccessedWithCondition (1) is set here, but DisplayRecoveryResult on
                        ' page 1 sets the final code from the list: 1 if it has entries, 0 if it
                        ' is empty.
                        _DeleteFailureList = alFailureList
                    End If

                    '修復確認へログ
                    tabApplicationRecoverer.SelectedIndex = 1

                ' Page 1 shows the repair result. DisplayRecoveryResult has already set
                ' _IsCompletedAllProcess, so this Close passes FormClosing without a question.
                Case 1
                    '==================================
                    ' 以下は修復インストールの場合は完了通知画面をスキップしてアプリケーションを終了。
                    ' アンインストールの場合は失敗通知画面を前のステータスで表示する。
                    '==================================
                    Close()

                ' Page 2 lists files or folders that could not be removed. F8 here carries on with
                ' the same database steps that UninstallApplication runs after a clean deletion.
                Case 2
                    '==================================
                    ' 以下はアンインストールの場合に実行されるため修復インストールはスキップしてアプリケーションを終了。
                    ' アンインストールの場合はメンテナンスのファイル削除にて失敗したファイルがある為モジュールの削除失敗処理へ。
                    '==================================

                    ' メンテナンスモジュール削除にてエラーがある為アンインストール処理を継続する。
                    ' その際の注意点として端末管理情報を更新し、PC_ライセンスIDをリセットする必要がある。

                    ' 端末管理情報更新
                    If Not UpdatePcKanriJyouhou() Then
                        ' UpdateFailed (11) replaces whatever code was there, and the reset still
                        ' runs.
                        Environment.ExitCode = 11
                    End If

                    ' 端末個別ライセンスＩＤリセット
                    If Not ResetPcLicenceId() Then
                        ' A failed reset moves to page 3 and keeps the form open for the
                        ' explanation text. The exit code is left as the earlier steps set it.
                        tabApplicationRecoverer.SelectedIndex = 3
                        Exit Sub
                    End If

                    ' Only a code that was never set becomes 0. Worked example: deletion left
                    ' failures, so UninstallApplication set 1; update and reset succeed here; the
                    ' code stays 1, and Main then reports 0 for uninstall.
                    If Environment.ExitCode = Int32.MinValue Then
                        Environment.ExitCode = 0
                    End If

                    ' 次へボタンしか表示しない処理に切り替わる為、終了チェックを行わない設定
                    _IsCompletedAllProcess = True

                    Close()

                ' Page 3 explains the failed reset, and F8 ends the run with ResetFailed (12).
                Case 3
                    '==================================
                    ' 以下はアンインストールの場合に実行されるため修復インストールはスキップしてアプリケーションを終了。
                    ' アンインストールの場合は端末個別ライセンスＩＤのリセットに失敗した為端末個別ライセンスＩＤリセット失敗処理
                    '==================================

                    ' 端末個別ライセンスＩＤリセット失敗は終了コードを ResetFailed とする
                    Environment.ExitCode = 12
                    ' 次へボタンしか表示しない処理に切り替わる為、終了チェックを行わない設定
                    _IsCompletedAllProcess = True
                    Close()
            End Select

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogInfo("F8ボタン押下：終了")
        End Try

    End Sub
#End Region

#Region "アプリケーション終了"
    ''' <summary>
    ''' アプリケーション終了ボタン Click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ApplicationRecoverer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            LogInfo("終了ボタン押下：開始")
            ' After a finished flow the close is never questioned, and the exit code is left as it
            ' was set.
            If Not _IsCompletedAllProcess Then
                ' The listed codes come from Load or early checks and are only logged. Every other
                ' code, including Int32.MinValue, Failed and Aborted, takes the Case Else path
                ' with its exit question.
                Select Case Environment.ExitCode
                    '==================================
                    ' 以下の場合は各処理にてエラーが発生している
                    '==================================
                    Case ARStat.ExecutedMultiple
                        LogError("修復インストールクラス終了：多重起動エラー")

                    Case ARStat.IllegalArgument
                        LogError("修復インストールクラス終了：起動引数不正エラー")

                    Case ARStat.NotInstalled
                        LogError("修復インストールクラス終了：未インストールエラー")

                    Case ARStat.CantGetLicenceFile
                        LogError("修復インストールクラス終了：ライセンスファイル取得エラー")

                    Case ARStat.CantGetHashId
                        LogError("修復インストールクラス終了：ハッシュＩＤ取得エラー")

                    Case ARStat.CantGetPcLicenceId
                        LogError("修復インストールクラス終了：端末個別ライセンスＩＤ取得エラー")

                    Case ARStat.CantGetPcKanriStatus
                        LogError("修復インストールクラス終了：端末管理ステータス取得エラー")

                    Case Else
                        ' Declared Int64 to hold messageTitle's return. Yes or OK confirms the
                        ' close, and No or Cancel keeps the form open; any other return leaves
                        ' both the close and the code unchanged.
                        Dim intResult As Int64
                        ' 終了確認メッセージの表示
                        If _IsNeedExitConfirmation Then
                            ' 「終了してよろしいですか？」
                            intResult = messageTitle("UTL_Q20002", TITLE_DIALOG, TITLE_DIALOG)

                            Select Case intResult
                                '　[はい]が選択された場合
                                Case vbYes, vbOK
                                    ' Aborted (3) overwrites any earlier code, e.g. a Failed (2)
                                    ' from Load. Setting DialogResult on the modal form also ends
                                    ' ShowDialog with Abort.
                                    Environment.ExitCode = ARStat.Aborted
                                    Me.DialogResult = DialogResult.Abort
                                    LogInfo("完了せずに終了")

                                    '　[いいえ]が選択された場合
                                Case vbNo, vbCancel
                                    ' e.Cancel keeps the form open. The code is not touched, so a
                                    ' 3 set earlier by tsbEsc_Click stays.
                                    e.Cancel = True
                                    LogInfo("終了をキャンセル")
                            End Select
                        Else
                            Environment.ExitCode = ARStat.Aborted
                            Me.DialogResult = DialogResult.Abort
                            LogInfo("完了せず確認無しで終了")
                        End If
                End Select
            End If
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogInfo("終了ボタン押下：終了")
        End Try

    End Sub
#End Region

#End Region

#Region "[ Method ]"

#Region "修復インストール初期表示処理"
    ''' <summary>
    ''' 修復インストール初期表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RecoveryApplication()
        Try
            LogInfo("修復インストール初期化処理：開始")

            ' 修復インストール説明、完了・結果通知画面初期化
            InitializeRecoverySetsumei()
            ' After both pages are cleared, selecting page 4 and then page 0 also makes sure the
            ' Selected handler runs for page 0, which loads the description text. Assigning the
            ' index that is already selected raises no Selected event.
            InitializeRecoveryComplete()

            '最後にダミー画面を選択して他のタブページの長さを揃える
            tabApplicationRecoverer.SelectedIndex = 4
            ' 修復インストール説明画面へ遷移
            tabApplicationRecoverer.SelectedIndex = 0

        Catch ex As Exception
            LogError("修復インストール初期化処理エラー：" & ex.Message)
            ' Failed (2) here leaves the form open, and FormClosing asks before closing.
            Environment.ExitCode = 2
        Finally
            LogInfo("修復インストール初期化処理：終了")
        End Try

    End Sub
#End Region

#Region "アンインストール処理"
    ''' <summary>
    ''' アンインストール処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UninstallApplication()
        ' Module and directory failures are gathered separately and then appended to the shared
        ' _DeleteFailureList, which page 2 displays.
        Dim alDirectoryDeleteFailedList As New ArrayList
        Dim alModuleDeleteFailedList As New ArrayList
        Try

            LogInfo("アンインストール処理：開始")
            ' アンインストール失敗通知、端末個別ライセンスＩＤリセット失敗通知画面初期化
            InitializeUninstallFailed()
            InitializeResetPcLicenceIdFailed()
            LogInfo("各画面初期化：完了")

            ' メンテナンスモジュールの削除
            If Not DeleteModules(alModuleDeleteFailedList) Then
                LogWarn("アンインストール：一部モジュール削除失敗")

                ' A partial deletion counts as SuccessedWithCondition (1), not as a failure, and
                ' the run goes on.
                Environment.ExitCode = ARStat.SuccessedWithCondition
                _DeleteFailureList.AddRange(alModuleDeleteFailedList)
            End If

            ' インストールディレクトリの削除
            If Not DeleteDirectry(alDirectoryDeleteFailedList) Then
                LogWarn("アンインストール：関連ディレクトリ削除失敗")

                Environment.ExitCode = ARStat.SuccessedWithCondition
                _DeleteFailureList.AddRange(alDirectoryDeleteFailedList)
            End If

            ' Any entry sends the user to page 2 and stops here. The database update and the reset
            ' then run only when F8 is pressed on that page (tsbF8_Click case 2).
            If _DeleteFailureList Is Nothing OrElse _
               _DeleteFailureList.Count <> 0 Then
                LogWarn("削除失敗有りのためアンインストール失敗通知画面へ遷移")
                tabApplicationRecoverer.SelectedIndex = 2
                Exit Sub
            Else
                LogInfo("アンインストール・ファイル／ディレクトリ削除：成功")
            End If

            ' 端末管理情報更新
            If Not UpdatePcKanriJyouhou() Then
                LogWarn("アンインストール・端末管理情報更新：失敗")

                ' A failed update does not stop the reset; the code only records 1.
                Environment.ExitCode = ARStat.SuccessedWithCondition
            End If

            LogInfo("アンインストール・端末管理情報更新：完了")

            ' 端末個別ライセンスＩＤリセット
            If Not ResetPcLicenceId() Then
                LogWarn("アンインストール：端末個別ライセンスＩＤリセット失敗")

                ' Reset failure leaves the form open on page 3 with _IsCompletedAllProcess still
                ' False.
                tabApplicationRecoverer.SelectedIndex = 3
                Exit Sub
            End If

            LogInfo("アンインストール・端末個別ライセンスＩＤリセット：完了")

            ' Example: with no failures and no update problem the code is still Int32.MinValue and
            ' becomes 0, while an earlier 1 stays 1.
            If Environment.ExitCode = Int32.MinValue Then
                Environment.ExitCode = 0
            End If

            ' 次へボタンしか表示しない処理に切り替わる為、終了チェックを行わない設定
            _IsCompletedAllProcess = True
            ' 終了
            Close()


        Catch ex As Exception
            LogError("アンインストール処理時エラー：" & ex.Message)
            Environment.ExitCode = 2
        Finally
            LogInfo("アンインストール処理：終了")
        End Try
    End Sub

#End Region

#Region "端末個別ライセンスＩＤ取得処理"
    ''' <summary>端末個別ライセンスＩＤ取得処理</summary>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Public Function GetPcLicenceId(ByVal hashId As String, _
                                   ByRef returnValue As String) As Boolean

        ' Looks up the per-terminal licence ID for a hash ID through query UTL3AR010301 and
        ' accepts only a single non-blank result. Any error is logged and turned into False.
        Dim blnRetCode As Boolean = False
        Dim da As DataAccessor

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' Cleared first so that a failure does not leave an earlier ID in the caller's
            ' variable.
            returnValue = String.Empty

            '変数とオブジェクトを宣言
            Dim ds As DataSet
            Dim CE3AR01ACSDB01 As IDataAccessResult

            '接続
            da = New DataAccessor(Me._ActiveKanriInfo)
            Using da
                Try
                    'SQLの実行
                    CE3AR01ACSDB01 = da.ExecuteQuery("UTL3AR010301", _
                                                     New String() {"HashId"}, _
                                                     New Object() {hashId})

                    'エラーチェック
                    If CE3AR01ACSDB01.ResultCode <> 0 Then
                        'エラー発生時の処理
                        Throw New Exception(CE3AR01ACSDB01.ErrorMessage)
                    End If

                    'データの取得
                    ds = CE3AR01ACSDB01.DataSet

                    If ds Is Nothing OrElse _
                       ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If

                    ' Zero rows and several rows fail alike: 2 matching rows give False just as 0
                    ' rows do.
                    If ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    End If

                    ' StringUtil.nvl is asked for row 0, column pc_kobetsu_licence_id, with
                    ' String.Empty as the last argument. Trimming means an ID of only spaces
                    ' counts as empty and fails below.
                    returnValue = StringUtil.nvl(ds.Tables(0), 0, "pc_kobetsu_licence_id", String.Empty).Trim

                    If returnValue = String.Empty Then
                        Throw New Exception("端末個別ライセンスＩＤが NULL or 空")
                    End If
                Catch ex As Exception
                    ' 取得失敗はエラー終了
                    Throw ex
                End Try
            End Using

            ' 取得した端末個別ライセンスＩＤを返り値に設定
            ' 成功終了
            blnRetCode = True

            Return blnRetCode

        Catch ex As Exception
            LogError("端末個別ライセンスＩＤ取得エラー：" & ex.Message)
            blnRetCode = False
            Return blnRetCode

        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try


    End Function
#End Region

#Region "プログラムメンテナンスにてインストールされるモジュール一覧取得処理"
    ''' <summary>プログラムメンテナンスにてインストールされるモジュール一覧取得処理</summary>
    ''' <param name="dranolixDir">取得する DRANOLIX のディレクトリ</param>
    ''' <param name="currentDir">取得する カレントディレクトリ</param>
    ''' <param name="moduleList">取得する モジュール一覧 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function GetModuleList(ByVal dranolixDir As String, _
                                   ByVal currentDir As String, _
                                   ByRef moduleList As ArrayList) As Boolean
        ' Reads the file list of modules installed by program maintenance (query UTL3AR010304) and
        ' maps the relative paths in target_file onto the install directory. dranolixDir must end with
        ' "\". An empty table counts as failure.
        Dim blnRetCode As Boolean = False
        Dim moduleTable As DataTable = Nothing
        Dim iDataAccessResult As IDataAccessResult = Nothing
        Dim appDirName As String = String.Empty
        Dim srcStr As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            LogInfo("プログラムメンテナンスにてインストールされるモジュール一覧の取得：開始")

            LogInfo("モジュール管理テーブルからデータを取得：開始")
            ' 変数とオブジェクトを宣言
            Using da As DataAccessor = New DataAccessor(Me._ActiveKanriInfo)
                Try
                    ' SQLの実行
                    LogDebug("SQL実行：UTL3AR010304")
                    iDataAccessResult = da.ExecuteQuery(New SQLInfo("UTL3AR010304"))

                    ' エラーチェック
                    If iDataAccessResult.ResultCode <> 0 Then
                        'エラー発生時の処理
                        Throw New Exception(iDataAccessResult.ErrorMessage)
                    End If

                    ' データテーブルの取得
                    If iDataAccessResult.DataSet Is Nothing OrElse _
                        iDataAccessResult.DataSet.Tables.Count <> 1 Then
                        Throw New System.Exception("モジュール管理テーブルの取得失敗")
                    End If

                    ' 取得したデータテーブルを代入
                    moduleTable = iDataAccessResult.DataSet.Tables(0).Copy

                    ' A query that runs but returns no rows is treated as failure, so
                    ' DeleteModules stops before deleting anything when the module table is empty.
                    If moduleTable Is Nothing OrElse moduleTable.Rows.Count = 0 Then
                        Throw New System.Exception("モジュール管理テーブルから取得したデータが0件です。")
                    End If
                Catch ex As Exception
                    ' データテーブルの取得失敗した場合は例外処理
                    Throw ex
                Finally
                    LogInfo("モジュール管理テーブルからデータを取得：終了")
                End Try

            End Using


            ' 置換対象のディレクトリを設定
            LogInfo("対象ディレクトリの取得・設定：開始")

            ' appディレクトリ名の取得
            appDirName = GetAppDirectoryName()

            ' appDirName comes from the folder this tool's own exe sits in, not from dranolixDir. The
            ' mapping therefore assumes that a folder with the same name exists directly under the
            ' install directory.
            LogInfo(String.Format("ディレクトリ情報「インストールディレクトリ\bin」      ：{0}{1}", dranolixDir, appDirName))
            LogInfo(String.Format("ディレクトリ情報「インストールディレクトリ\bin\ja」   ：{0}{1}\ja", dranolixDir, appDirName))
            LogInfo(String.Format("ディレクトリ情報「インストールディレクトリ\help」     ：{0}help", dranolixDir))
            LogInfo(String.Format("ディレクトリ情報「インストールディレクトリ\resources」：{0}resources", dranolixDir))

            LogInfo("対象ディレクトリの取得・設定：終了")

            LogInfo("取得したデータをDataTable→ArrayListに変更：開始")
            '  ArrayList の初期化
            If moduleList IsNot Nothing Then
                ' The caller's list is reused if it exists; otherwise a new one is handed back
                ' through the ByRef argument. Either way it ends up holding only this query's
                ' entries.
                moduleList.Clear()
            End If

            If moduleList Is Nothing Then
                moduleList = New ArrayList
            End If

            For Each drModule As DataRow In moduleTable.Rows
                ' Worked example with dranolixDir "C:\X\" and appDirName "bin": "..\help\a.chm"
                ' becomes "C:\X\help\a.chm", ".\ja\b.dll" becomes "C:\X\bin\ja\b.dll", and
                ' ".\c.dll" becomes "C:\X\bin\c.dll". Other entries are kept as they are.
                srcStr = drModule("target_file").ToString

                ' DataTable の ..\help\ を インストールディレクトリ\help\に置換
                If srcStr.Contains("..\help\") Then
                    ' Order matters here: '..\help\' and '..\resources\' contain '.\', so they
                    ' must be replaced before the general '.\' step. Done the other way round,
                    ' '..\help\a.chm' would turn into '.C:\X\bin\help\a.chm'. Replace changes
                    ' every occurrence, not only a leading one.
                    srcStr = srcStr.Replace("..\help\", String.Format("{0}help\", dranolixDir))
                End If

                ' DataTable の ..\resources\ を インストールディレクトリ\resources\に置換
                If srcStr.Contains("..\resources\") Then
                    srcStr = srcStr.Replace("..\resources\", String.Format("{0}resources\", dranolixDir))
                End If

                ' DataTable の .\ja\ を インストールディレクトリ\appディレクトリ名\ja\ に置換
                If srcStr.Contains(".\ja\") Then
                    srcStr = srcStr.Replace(".\ja\", String.Format("{0}{1}\ja\", dranolixDir, appDirName))
                End If

                ' DataTable の .\ を インストールディレクトリ\appディレクトリ名\ に置換
                If srcStr.Contains(".\") Then
                    ' Any '.\' left after the steps above is taken as relative to the app folder
                    ' under the install directory.
                    srcStr = srcStr.Replace(".\", String.Format("{0}{1}\", dranolixDir, appDirName))
                End If

                ' DataTable から取得し編集した ファイルの場所をリストに追加
                moduleList.Add(srcStr)

            Next drModule

            LogInfo("取得したデータをDataTable→ArrayListに変更：終了")

            '成功終了
            blnRetCode = True

        Catch ex As Exception
            LogError("プログラムメンテナンスにてインストールされるモジュール一覧の取得エラー：" & ex.Message)
            blnRetCode = False

        Finally
            ' The copied table is released whether or not the mapping succeeded. moduleList holds
            ' only strings, so nothing depends on the table afterwards.
            If moduleTable IsNot Nothing Then
                moduleTable.Clear()
                moduleTable.Dispose()
                moduleTable = Nothing
            End If

            LogInfo("プログラムメンテナンスにてインストールされるモジュール一覧の取得：終了")
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return blnRetCode

    End Function

#End Region

#Region "端末管理情報更新処理"
    ''' <summary>
    ''' 端末情報テーブル更新処理
    ''' </summary>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function UpdatePcKanriJyouhou() As Boolean

        ' Sends the OS, .NET and DRANOLIX version strings for _PcLicenceId and _HashId to the server
        ' (UTL3AR010303). A failed lookup of any string sets exit code 1 but still sends what was
        ' collected. The first cell of the result must be exactly 1, the count of updated rows.
        Dim blnRetCode As Boolean = False
        Dim da As DataAccessor

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' OS情報取得
            If Not GetOsInformation(_OsInfo) Then
                LogWarn("OS 情報取得：失敗")
                Environment.ExitCode = ARStat.SuccessedWithCondition
            Else
                LogInfo("OS 情報取得：成功")
            End If

            ' .NET Framework 情報取得
            If Not GetDotNetFrameworkInformation(_DotNetInfo) Then
                LogWarn(".NET Framework 情報取得：失敗")
                Environment.ExitCode = ARStat.SuccessedWithCondition
            Else
                LogInfo(".NET Framework 情報取得：成功")
            End If

            ' DRANOLIX バージョン情報取得
            If Not GetDranolixVersionInformation(_DranolixInfo) Then
                LogWarn("DRANOLIX バージョン情報取得：失敗")
                Environment.ExitCode = ARStat.SuccessedWithCondition
            Else
                LogInfo("DRANOLIX バージョン情報取得：成功")
            End If

            Dim ds As DataSet
            Dim CE3AR01ACSDB01 As IDataAccessResult

            da = New DataAccessor(Me._ActiveKanriInfo)
            Using da
                Try
                    'SQLの実行
                    LogDebug("SQL実行：UTL3AR010303")
                    CE3AR01ACSDB01 = da.ExecuteNonQuery("UTL3AR010303", _
                                                        New String() {"PcLicenceId", _
                                                                      "HashId", _
                                                                      "OsInfo", _
                                                                      "DotNetInfo", _
                                                                      "DranolixInfo"}, _
                                                        New Object() {_PcLicenceId, _
                                                                      _HashId, _
                                                                      _OsInfo, _
                                                                      _DotNetInfo, _
                                                                      _DranolixInfo})

                    'エラーチェック
                    If CE3AR01ACSDB01.ResultCode <> 0 Then
                        'エラー発生時の処理
                        Throw New Exception(CE3AR01ACSDB01.ErrorMessage)
                    End If

                    'データの取得
                    ds = CE3AR01ACSDB01.DataSet

                    If ds Is Nothing OrElse _
                       ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If

                    ' The first cell of the only table is read with '0' as default, so a missing
                    ' value counts as zero updated rows. Exactly one row must change: 0 and 2 both
                    ' fail, unlike ResetPcLicenceId, which accepts any non-zero count.
                    If CInt(StringUtil.nvl(ds.Tables(0), 0, 0, "0")) <> 1 Then
                        Throw New Exception("更新件数エラー")
                    End If
                Catch ex As Exception
                    ' 取得失敗はエラー終了
                    Throw ex
                End Try

            End Using

            ' 成功終了
            blnRetCode = True

            Return blnRetCode

        Catch ex As Exception
            LogError("端末管理情報更新エラー：" & ex.Message)
            blnRetCode = False
            Return blnRetCode
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Function
#End Region

#Region "端末個別ライセンスＩＤ更新処理"
    ''' <summary>
    ''' 端末個別ライセンスＩＤ更新処理
    ''' </summary>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function ResetPcLicenceId() As Boolean

        Dim blnRetCode As Boolean = False
        Dim da As DataAccessor

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            Dim ds As DataSet
            Dim CE3AR01ACSDB01 As IDataAccessResult

            da = New DataAccessor(Me._ActiveKanriInfo)
            Using da
                Try
                    'SQLの実行
                    LogDebug("SQL実行：UTL3AR010401")
                    ' Only _PcLicenceId is sent, so GetPcLicenceId must have filled it first,
                    ' either in Load or on page 0 of tsbF8_Click.
                    CE3AR01ACSDB01 = da.ExecuteNonQuery("UTL3AR010401", _
                                                        New String() {"PcLicenceId"}, _
                                                        New Object() {_PcLicenceId})

                    'エラーチェック
                    If CE3AR01ACSDB01.ResultCode <> 0 Then
                        'エラー発生時の処理
                        Throw New Exception(CE3AR01ACSDB01.ErrorMessage)
                    End If

                    'データの取得
                    ds = CE3AR01ACSDB01.DataSet

                    If ds Is Nothing OrElse _
                       ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    End If

                    ' Any non-zero count passes, so 2 rows reset still returns True; 0 or a
                    ' missing value fails.
                    If CInt(StringUtil.nvl(ds.Tables(0), 0, 0, "0")) = 0 Then
                        Throw New Exception("更新件数エラー")
                    End If
                Catch ex As Exception
                    ' 更新失敗はエラー終了
                    Throw ex
                End Try

            End Using

            blnRetCode = True

        Catch ex As Exception
            LogError("端末管理情報更新エラー：" & ex.Message)
            blnRetCode = False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "Color設定"
    ''' <summary>
    ''' Color設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetColor()

        ' Reads DisplaySettings.ColorIds when the form loads, after Main has called
        ' SetDisplayColor. Every tab page gets the tab colours, the dummy page included.
        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back
        Me.ForeColor = DisplaySettings.ColorIds.CLR_Frm1_All_Fore
        tabApplicationRecoverer.BackColor = DisplaySettings.ColorIds.CLR_Tab1_All_Back
        tabApplicationRecoverer.ForeColor = DisplaySettings.ColorIds.CLR_Tab1_All_Fore

        tbpRecoverySetsumei.BackColor = DisplaySettings.ColorIds.CLR_Tab1_All_Back
        tbpRecoverySetsumei.ForeColor = DisplaySettings.ColorIds.CLR_Tab1_All_Fore
        tbpRecoveryComplete.BackColor = DisplaySettings.ColorIds.CLR_Tab1_All_Back
        tbpRecoveryComplete.ForeColor = DisplaySettings.ColorIds.CLR_Tab1_All_Fore
        tbpUninstallFailed.BackColor = DisplaySettings.ColorIds.CLR_Tab1_All_Back
        tbpUninstallFailed.ForeColor = DisplaySettings.ColorIds.CLR_Tab1_All_Fore
        tbpResetPcLicenceIdFailed.BackColor = DisplaySettings.ColorIds.CLR_Tab1_All_Back
        tbpResetPcLicenceIdFailed.ForeColor = DisplaySettings.ColorIds.CLR_Tab1_All_Fore
        tbpDummy.BackColor = DisplaySettings.ColorIds.CLR_Tab1_All_Back
        tbpDummy.ForeColor = DisplaySettings.ColorIds.CLR_Tab1_All_Fore

    End Sub
#End Region
#End Region

#Region "[ Initialize ]"

#Region " INIファイル等共通情報 "
    ''' <summary>
    ''' INIファイル等共通情報
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCommonData()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' フォームタイトル
            Me.Text = TITLE_ApplicationRecoverer

            ' タイトルバー関連
            tsBar.ShowItemToolTips = False

            ' Color設定
            SetColor()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub
#End Region

#Region "修復インストール説明画面初期化"
    ''' <summary>
    ''' 修復インストール画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeRecoverySetsumei()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            '修復インストール説明画面クリア
            txtRecoverySetsumei.Clear()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub
#End Region

#Region "修復インストール完了・結果通知画面初期化"
    ''' <summary>
    ''' １－４．修復インストール完了・結果通知画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeRecoveryComplete()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            '修復インストール完了・結果通知画面のコントロール初期化
            lbxRecoveryFailureList.Items.Clear()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "アンインストール失敗通知画面初期化"
    ''' <summary>
    ''' アンインストール失敗通知画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeUninstallFailed()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            'アンインストール失敗通知画面のコントロール初期化
            lbxUninstallFailureList.Items.Clear()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "端末個別ライセンスＩＤリセット失敗通知画面初期化"
    ''' <summary>
    ''' 端末個別ライセンスＩＤリセット失敗通知画面初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeResetPcLicenceIdFailed()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' Clears text left from an earlier display, so the page shows only what
            ' DisplayResetPcLicenceIdSetsumei reads.
            txtResetPcLicenceIdFailed.Clear()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#End Region

#Region "[ 表示部 ]"
    ''' <summary>
    ''' 表示部（SheetIndexにて表示制御し対応するクラス内メソッドを呼ぶ）
    ''' </summary>
    ''' <param name="sender">tabApplicationRecoverer</param>
    ''' <param name="e">EventArgs</param>
    ''' <remarks></remarks>
    Private Sub tabApplicationRecoverer_Selected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tabApplicationRecoverer.Selected
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' Each page change updates the screen ID, the form title, the buttons and then the
            ' page content, in that order. The content loaders read fields such as
            ' _DeleteFailureList, so those must be set before the index changes.
            Select Case tabApplicationRecoverer.SelectedIndex
                Case 0
                    _NowScreenId = SID_RecoverySetsumei
                    Me.Text = TITLE_RecoverySetsumei
                    SetButtonStatus(TabAR.RecoverySetsumei)
                    DisplayRecoverySetsumei()
                Case 1
                    _NowScreenId = SID_RecoveryComplete
                    Me.Text = TITLE_RecoveryComplete
                    SetButtonStatus(TabAR.RecoveryComplete)
                    ' DisplayRecoveryResult also sets the exit code and marks the flow complete,
                    ' so showing page 1 is what finishes a repair.
                    DisplayRecoveryResult(_DeleteFailureList)
                Case 2
                    _NowScreenId = SID_UninstallFailed
                    Me.Text = TITLE_UninstallFailed
                    SetButtonStatus(TabAR.UninstallFailed)
                    DisplayUninstallfailureList(_DeleteFailureList)
                Case 3
                    _NowScreenId = SID_ResetPcLicenceIdFailed
                    Me.Text = TITLE_ResetPcLicenceIdFailed
                    SetButtonStatus(TabAR.ResetPcLicenceIdFailed)
                    DisplayResetPcLicenceIdSetsumei()
                ' Page 4, and any other index, gets the dummy layout with only F1 and Esc.
                Case Else
                    _NowScreenId = SID_Dummy
                    Me.Text = TITLE_Dummy
                    SetButtonStatus(TabAR.Dummy)
                    LogInfo("ダミー画面へ遷移")
            End Select

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "表示部ボタン表示制御処理"
    ''' <summary>表示部ボタン表示制御処理</summary>
    ''' <param name="tabNum">起動モードに対応するボタン制御用列挙体</param>
    ''' <remarks></remarks>
    Private Sub SetButtonStatus(ByVal tabNum As TabAR)
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' F1 is always shown. The F8 text follows the step (next, finish, continue), and the
            ' result and failure pages offer F8 but no Esc button.
            Select Case tabNum
                Case TabAR.RecoverySetsumei
                    tsbF1.Visible = True
                    tsbF1.Enabled = True
                    tsbF8.Visible = True
                    tsbF8.Enabled = True
                    tsbF8.Text = "次へ"
                    tsbEsc.Visible = True
                    tsbEsc.Enabled = True

                Case TabAR.RecoveryComplete


                    tsbF1.Visible = True
                    tsbF1.Enabled = True
                    tsbF8.Visible = True
                    tsbF8.Enabled = True
                    tsbF8.Text = "完了"
                    tsbEsc.Visible = False
                    tsbEsc.Enabled = False

                Case TabAR.UninstallFailed
                    tsbF1.Visible = True
                    tsbF1.Enabled = True
                    tsbF8.Visible = True
                    tsbF8.Enabled = True
                    tsbF8.Text = "続行"
                    tsbEsc.Visible = False
                    tsbEsc.Enabled = False

                Case TabAR.ResetPcLicenceIdFailed
                    tsbF1.Visible = True
                    tsbF1.Enabled = True
                    tsbF8.Visible = True
                    tsbF8.Enabled = True
                    tsbF8.Text = "続行"
                    tsbEsc.Visible = False
                    tsbEsc.Enabled = False

                Case Else
                    tsbF1.Visible = True
                    tsbF1.Enabled = True
                    ' On the dummy page F8 is hidden and disabled, which also turns off the F8 key
                    ' in ApplicationRecoverer_KeyDown.
                    tsbF8.Visible = False
                    tsbF8.Enabled = False
                    tsbF8.Text = String.Empty
                    tsbEsc.Visible = True
                    tsbEsc.Enabled = True
            End Select

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try


    End Sub
#End Region

#Region "修復インストール説明語表示処理"
    ''' <summary>
    ''' 修復インストール説明語表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayRecoverySetsumei()
        Dim sSetsumeiFilePath As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")


            ' 表示する説明格納ファイルのパスを取得
            If Not GetAppSettings("RestorationExplanationFile", sSetsumeiFilePath) Then
                Throw New Exception("修復インストール説明ファイルパス取得：失敗")
            Else
                If String.IsNullOrEmpty(sSetsumeiFilePath) Then
                    Throw New Exception("修復インストール説明ファイルパス取得：失敗")
                End If

                ' The setting is appended by plain concatenation to the folder above the
                ' executable's folder, so it needs a leading '\'. Example: an executable at
                ' C:\X\bin\tool.exe with the setting '\help\a.txt' gives C:\X\help\a.txt.
                LogInfo("修復インストール説明ファイルパス取得：成功")
            End If

            ' 実行パスの親ディレクトリに説明格納ファイルの相対パスを連結する。
            sSetsumeiFilePath = System.IO.Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).Parent.FullName & sSetsumeiFilePath

            ' ファイルが存在しているか確認
            If Not File.Exists(Path.GetFullPath(sSetsumeiFilePath)) Then
                Throw New Exception("修復インストール説明ファイル存在チェック：失敗")
            Else
                ' 格納する説明格納ファイルが存在している場合
                LogInfo("修復インストール説明ファイル存在チェック：成功")
            End If


            ' 説明語文章を読み込む
            Using sr As New StreamReader(sSetsumeiFilePath, System.Text.Encoding.UTF8)
                ' The file is read as UTF-8 in one piece. A missing file or a read error is only
                ' logged, leaving the box empty as InitializeRecoverySetsumei left it.
                Try
                    ' 文章を一気に変数へ読込
                    txtRecoverySetsumei.Text = sr.ReadToEnd()

                Catch ex As Exception
                    LogError("修復インストール説明文言取得：失敗")
                    Throw ex
                Finally
                    sr.Dispose()
                End Try
            End Using

            ' Select(0, 0) puts the caret at the start with nothing selected, so the text is shown
            ' from its top.
            LogInfo("修復インストール説明文言取得：成功")

            ' 説明語の表示設定処理を行う
            '　ファイルを読み込んで初期表示が終わった状態（文字列の先頭が選択されている）で
            '　開始するようにテキストボックスへ設定する
            txtRecoverySetsumei.Select(start:=0, length:=0)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "修復インストール完了・結果通知画面表示処理"
    ''' <summary>
    ''' 修復インストール完了・結果通知画面表示処理
    ''' </summary>
    ''' <param name="failureList">表示する文字列 ArrayList</param>
    ''' <remarks></remarks>
    Private Sub DisplayRecoveryResult(ByVal failureList As ArrayList)

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' 削除失敗ファイル一覧に表示
            If failureList IsNot Nothing AndAlso _
               failureList.Count <> 0 Then
                ' Binding the ArrayList through DataSource shows each entry by its text. Any entry
                ' means SuccessedWithCondition (1); no entries means Successed (0), with the list
                ' and its label hidden.
                lbxRecoveryFailureList.DataSource = failureList
                Environment.ExitCode = ARStat.SuccessedWithCondition
            Else
                lblAR0202.Visible = False
                lbxRecoveryFailureList.Visible = False
                Environment.ExitCode = ARStat.Successed
            End If
            ' Marking the flow complete here is what lets the later Close on page 1 pass
            ' FormClosing without a question.
            _IsCompletedAllProcess = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "アンインストール失敗通知画面表示処理"
    ''' <summary>
    ''' アンインストール失敗通知画面表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayUninstallfailureList(ByVal failureList As ArrayList)

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' 削除失敗ファイル一覧に表示
            If failureList IsNot Nothing AndAlso _
               failureList.Count <> 0 Then
                ' A missing or empty list leaves the box empty as InitializeUninstallFailed left
                ' it, and the exit code is not touched here.
                lbxUninstallFailureList.DataSource = failureList
            End If

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "端末個別ライセンスＩＤリセット失敗通知画面表示処理"
    ''' <summary>
    ''' 端末個別ライセンスＩＤリセット失敗通知画面表示処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayResetPcLicenceIdSetsumei()
        ' Follows the same steps as DisplayRecoverySetsumei with the
        ' PcLicenceIdResetFailureExplanationFile setting: folder above the executable plus the
        ' setting, read as UTF-8, caret at the start. Failures are only logged.
        Dim sSetsumeiFilePath As String = String.Empty
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' 表示する説明格納ファイルのパスを取得
            If Not GetAppSettings("PcLicenceIdResetFailureExplanationFile", sSetsumeiFilePath) Then
                Throw New Exception("端末個別ライセンスＩＤリセット失敗説明ファイルパス取得：失敗")
            Else
                LogInfo("端末個別ライセンスＩＤリセット失敗説明ファイルパス取得：成功")

                If String.IsNullOrEmpty(sSetsumeiFilePath) Then
                    Throw New Exception("端末個別ライセンスＩＤリセット失敗説明ファイルパス取得：失敗")
                End If

                LogInfo("端末個別ライセンスＩＤリセット失敗説明ファイルパス取得：成功")
            End If


            ' 実行パスの親ディレクトリに説明格納ファイルの相対パスを連結する
            sSetsumeiFilePath = System.IO.Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).Parent.FullName & sSetsumeiFilePath

            ' ファイルが存在しているか確認
            If Not File.Exists(Path.GetFullPath(sSetsumeiFilePath)) Then
                Throw New Exception("端末個別ライセンスＩＤリセット失敗説明ファイルパス取得：失敗")
            Else
                '　格納する説明格納ファイルが存在している場合
                LogInfo("端末個別ライセンスＩＤリセット失敗説明ファイルパス取得：成功")
            End If


            ' 説明語文章を読み込む
            Using sr As New StreamReader(sSetsumeiFilePath, System.Text.Encoding.UTF8)
                Try
                    ' 文章を一気に変数へ読込
                    txtResetPcLicenceIdFailed.Text = sr.ReadToEnd()

                Catch ex As Exception
                    LogError("端末個別ライセンスＩＤリセット失敗説明文言取得：失敗")
                    Throw ex
                Finally
                    sr.Dispose()
                End Try
            End Using

            LogInfo("端末個別ライセンスＩＤリセット失敗説明文言取得：成功")

            ' 説明語の表示設定処理を行う
            '　ファイルを読み込んで初期表示が終わった状態（文字列の先頭が選択されている）で
            '　開始するようにテキストボックスへ設定する
            txtResetPcLicenceIdFailed.Select(start:=0, length:=0)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

    End Sub
#End Region

#Region "[ 複数処理 ]"

#Region "モジュールの削除処理"
    ''' <summary>モジュールの削除処理</summary>
    ''' <param name="failureList">取得する 削除にてエラーが発生したファイル名</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function DeleteModules(ByRef failureList As ArrayList) As Boolean

        ' Builds the final delete list (module table entries, minus exclusions, plus retired
        ' files), deletes each file, then removes the 'ja' folder beside this executable.
        ' failureList must be an existing ArrayList, because failed paths are added to it.
        Dim blnRetCode As Boolean = False
        Dim currentDir As String = String.Empty
        Dim dranolixDir As String = String.Empty
        Dim checkModuleList As New ArrayList
        Dim exclusionList As New ArrayList
        Dim retirementList As New ArrayList
        Dim uifilesFolder As String = String.Empty

        Try
            LogInfo("プログラムメンテナンスでインストールされたファイルの削除：開始")

            '=================================================================
            ' 現在のカレントディレクトリとCR4Sのインストールされているパスを取得
            ' 取得したパスはDeleteFile() で使用する
            '=================================================================
            currentDir = System.Environment.CurrentDirectory
            'パスの最後が\ではなかった場合つける
            If currentDir.LastIndexOf("\") <> currentDir.Length - 1 Then
                ' Example: 'C:\Work' becomes 'C:\Work\'. For an empty string LastIndexOf gives -1
                ' and Length - 1 is also -1, so nothing is added.
                currentDir = String.Format("{0}{1}", currentDir, "\")
            End If

            '=================================================================
            'CR4Sのインストールパス取得
            '=================================================================
            If Not GetDranolixInstalledPath(dranolixDir) Then
                Throw New Exception("アプリケーションインストールディレクトリ取得：失敗：" & dranolixDir)
            End If
            'パスの最後が\ではなかった場合つける
            If dranolixDir.LastIndexOf("\") <> dranolixDir.Length - 1 Then
                ' Same rule as above. An empty install path, which GetDranolixInstalledPath
                ' returns with True when the key is absent, stays empty.
                dranolixDir = String.Format("{0}{1}", dranolixDir, "\")
            End If

            LogInfo("アプリケーションインストールディレクトリ取得：成功：" & dranolixDir)

            'アプリケーションインストールディレクトリ
            LogInfo(String.Format("アプリケーションインストールディレクトリ：{0}", dranolixDir))
            '現在のカレントディレクトリ
            LogInfo(String.Format("カレントディレクトリ                    ：{0}", currentDir))
            '自身の格納場所
            LogInfo(String.Format("修復インストール格納ディレクトリ        ：{0}", Path.GetDirectoryName(Application.ExecutablePath)))


            '=================================================================
            ' メンテナンスでインストールされるモジュールの一覧を取得してチェックリストに追加
            '=================================================================
            If Not GetModuleList(dranolixDir, currentDir, checkModuleList) Then
                LogError("「プログラムメンテナンスにてインストールされるモジュール」の一覧を取得：失敗")

                ' Only repair shows a message box here; uninstall only logs. Either way the throw
                ' below ends the method with False before anything is deleted.
                If _OperationMode.Equals(C_ARGUMENT_RECOVERY) Then
                    '（ＮＭＣ共通）エラーメッセージ取得
                    messageTitle("UTL_E20021", TITLE_DIALOG, "削除対象ファイル一覧")
                End If

                Throw New Exception("「プログラムメンテナンスにてインストールされるモジュール」の一覧を取得：失敗")
            Else
                LogInfo("「プログラムメンテナンスにてインストールされるモジュール」の一覧を取得：成功")
            End If


            '=================================================================
            ' 上記リストから削除するべきでない＝削除対象外であるファイルを削除
            '=================================================================
            If Not GetDeleteExclusionList(dranolixDir, exclusionList) Then
                Throw New Exception("削除対象外ファイルリスト取得：失敗")
            End If
            LogInfo("削除対象外ファイルリスト取得：成功")

            ' チェック対象リストから削除対象外リストに記載のファイルが存在した場合チェック対象リストから削除する。
            For i As Integer = 0 To exclusionList.Count - 1
                ' ArrayList.Remove matches with String.Equals, so an exclusion takes effect only
                ' when its FileInfo.FullName equals the mapped path exactly, case included. It
                ' removes only the first equal entry, so a path listed twice keeps one copy.
                checkModuleList.Remove(exclusionList(i))
            Next i

            LogInfo("削除対象ファイルリストから削除対象外ファイルを除外：成功")


            '=================================================================
            ' 除却されているがバージョン２．２時点のファイルについては実際に除却
            '=================================================================
            If Not GetRetirementList(dranolixDir, retirementList) Then
                Throw New Exception("削除が必要な除却済みファイルリスト取得：失敗")
            End If
            LogInfo("削除が必要な除却済みファイルリスト追加：成功")

            ' 除却対象のリストから除却されているがバージョン２．２時点のファイルが存在した場合チェック対象リストへ追加する。
            For i As Integer = 0 To retirementList.Count - 1
                ' Retired files are added even if they are already in the list. Deleting a path
                ' twice does no harm, because DeleteFile reports success when the file no longer
                ' exists.
                checkModuleList.Add(retirementList(i))
            Next i

            LogInfo("削除が必要な除却済みファイルを削除対象リストに追加：成功")

            '=================================================================
            '　削除対象ファイルリストを基にしたファイル削除
            '=================================================================
            LogInfo("削除対象ファイルリストを基にしたファイル削除：開始")
            ' Each failure is recorded and the loop goes on, so one locked file does not stop the
            ' rest.
            For Each checkModule In checkModuleList
                If Not DeleteFile(checkModule.ToString) Then
                    failureList.Add(checkModule.ToString)
                End If
            Next
            LogInfo("削除対象ファイルリストを基にしたファイル削除：終了")


            '=================================================================
            ' リソースファイルが格納されている全ディレクトリ（DRANOLIX\appディレクトリ\ja）を削除する処理を実行
            ' ※ root context 用の言語リソースファイルを格納しているディレクトリを削除する
            '=================================================================
            LogInfo("ランタイム用リソースファイル格納ディレクトリ削除：開始")

            ' This is the "ja" folder beside this tool's own exe, not one found through dranolixDir.
            uifilesFolder = System.IO.Path.Combine(GetAppDirectoryPath, "ja")

            LogInfo(String.Format("ランタイム用リソースファイル格納ディレクトリ情報を取得：{0}", uifilesFolder))

            ' ディレクトリが存在しない（既に削除されていた等）場合はスキップ
            If Directory.Exists(uifilesFolder) Then

                ' ディレクトリ（サブフォルダ含む）を削除する
                Try
                    ' Deletes recursively. An IOException, such as one from a file in use, is only
                    ' logged and does not add to failureList; other exceptions reach the outer
                    ' handler and make the result False.
                    Directory.Delete(uifilesFolder, True)

                Catch exIo As IOException
                    ' メンテナンスモジュール削除にて同様の理由で失敗しているときはログ出力するだけで終了する
                    LogWarn("ランタイム用リソースファイル格納ディレクトリ以下を削除中にエラー：" & exIo.Message)

                End Try
            Else
                LogInfo("ランタイム用リソースファイル格納ディレクトリは存在しない為スキップします。")
            End If

            LogInfo("ランタイム用リソースファイル格納ディレクトリ削除：終了")
            blnRetCode = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
            blnRetCode = False
        Finally

            ' Runs after success or error alike, so any recorded file failure turns the result
            ' into False even when nothing threw.
            If failureList IsNot Nothing AndAlso _
               failureList.Count <> 0 Then
                blnRetCode = False
            End If

            ' カレントディレクトリを元に戻す
            If Not String.IsNullOrEmpty(currentDir) Then
                ' Puts back the working directory read at the start.
                System.Environment.CurrentDirectory = currentDir
            End If
            LogInfo("プログラムメンテナンスでインストールされたファイルの削除：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "ディレクトリの削除処理"
    ''' <summary>
    ''' 関連ディレクトリの削除処理
    ''' </summary>
    ''' <param name="failureList">失敗したファイル一覧(Return)</param>
    ''' <returns>True:成功,Fales:エラーあり</returns>
    ''' <remarks>
    ''' 読み取り専用のファイル属性を解除することで、
    ''' ディレクトリ削除時に書き込み禁止エラーが出ないようにする。
    ''' </remarks>
    Private Function DeleteDirectry(ByRef failureList As ArrayList) As Boolean

        Dim blnRetCode As Boolean = False
        ' Dim ary(1) gives two slots: index 0 for the per-user folder and index 1 for the
        ' all-users folder.
        Dim ary(1) As String
        Dim moduleFiles As New ArrayList
        Dim appDataDir As String = String.Empty
        Dim currentDir As String = String.Empty

        Try
            LogInfo("関連ディレクトリ削除：開始")

            currentDir = System.Environment.CurrentDirectory

            ' ユーザ個別データディレクトリを削除する処理を実行
            If GetAppSettings("AppDataDir", appDataDir) Then
                ' Plain concatenation, so AppDataDir needs a leading '\'. Example: ApplicationData
                ' 'C:\D\Roaming' plus '\App' gives 'C:\D\Roaming\App'.
                ary(0) = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & appDataDir
                LogInfo(String.Format("ユーザ個別データ格納ディレクトリ情報を取得：{0}", ary(0)))
            Else
                ' Without this setting nothing is deleted. Exit Try jumps to Finally, and the
                ' method returns False with an empty failureList.
                Exit Try
            End If

            ' 全ユーザ共通データディレクトリを削除する処理を実行
            If GetAppSettings("CmnAppDataDir", appDataDir) Then
                ' appDataDir is reused for the second setting. A missing CmnAppDataDir also ends
                ' with False and nothing deleted, even though ary(0) was already resolved.
                ary(1) = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & appDataDir
                LogInfo(String.Format("全ユーザ共通データ格納ディレクトリ情報を取得：{0}", ary(1)))
            Else
                Exit Try
            End If


            ' 対象ディレクトリを削除する処理を実行
            LogInfo("対象リストを基にしたディレクトリ削除：開始")
            Dim subFolders() As String
            For Each folder As String In ary
                If Directory.Exists(folder) Then
                    ' 削除対象のディレクトリが存在している場合

                    If ((File.GetAttributes(folder) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                        ' ---NOWRITE---属性フラグと他の属性を付与している場合があるため論理和%で検出
                        ' ---NOWRITE---がある場合は各々のフォルダに対して、解除する、．
                        System.IO.File.SetAttributes(folder, System.IO.File.GetAttributes(folder) Xor FileAttributes.ReadOnly)
                    End If

                    ' Subfolders are listed at every depth before the delete, so each of them has
                    ' ReadOnly cleared.
                    subFolders = Directory.GetDirectories(folder, "*", System.IO.SearchOption.AllDirectories)

                    For i As Integer = 0 To subFolders.Count - 1
                        ' ディレクトリ全体を同じ設定とする為、格納されている各々のフォルダに対しても上記の処理を実行
                        If ((File.GetAttributes(subFolders(i)) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                            ' Xor after the ReadOnly test clears only that bit. ReadOnly plus
                            ' Archive (1 + 32 = 33) Xor 1 gives 32, Archive alone. The same rule
                            ' is applied to the top folder, each subfolder and each file found.
                            System.IO.File.SetAttributes(subFolders(i), System.IO.File.GetAttributes(subFolders(i)) Xor FileAttributes.ReadOnly)
                        End If
                    Next

                    ' 格納されている全てのファイルに対しても実行する。
                    If GetAllFiles(folder, "*.*", moduleFiles) Then
                        ' GetAllFiles returns False for a folder without files, which only skips
                        ' this loop. It clears moduleFiles on each call, so the second folder does
                        ' not repeat the first folder's files.
                        For Each moduleFile In moduleFiles
                            If File.Exists(moduleFile.ToString) AndAlso _
                               ((File.GetAttributes(moduleFile.ToString) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                                System.IO.File.SetAttributes(moduleFile.ToString, System.IO.File.GetAttributes(moduleFile.ToString) Xor FileAttributes.ReadOnly)
                            End If
                        Next
                    End If

                    ' フォルダ以下全部を削除
                    Try
                        ' An IOException here is only logged; the existence check after the loop
                        ' decides failure.
                        Directory.Delete(folder, True)
                    Catch exIo As IOException
                        ' メンテナンスモジュール削除にて同様の理由で失敗しているときはログ出力するだけで終了する
                        LogWarn("ディレクトリ以下全部削除中エラー：" & exIo.Message)
                    End Try
                End If

            Next
            ' Success is judged by whether each folder still exists: a folder kept by a locked
            ' file goes into failureList and makes the result False, and a folder that was never
            ' there counts as done.
            For Each folder As String In ary
                If Directory.Exists(folder) Then
                    failureList.Add(folder)
                End If
            Next

            LogInfo("対象リストを基にしたディレクトリ削除：終了")
            blnRetCode = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
            blnRetCode = False
        Finally
            If failureList IsNot Nothing AndAlso _
               failureList.Count <> 0 Then
                blnRetCode = False
            End If

            ' カレントディレクトリを元に戻す
            If Not String.IsNullOrEmpty(currentDir) Then
                System.Environment.CurrentDirectory = currentDir
            End If

            LogInfo("関連ディレクトリ削除：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "CR4Sインストールパスの取得"
    ''' <summary>DRANOLIX のインストールされているパスを取得</summary>
    ''' <param name="dranolixDir">取得する DRANOLIX のディレクトリ</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Public Function GetDranolixInstalledPath(ByRef dranolixDir As String) As Boolean

        ' Reads the install directory from the app_install_dir entry of the version file. The file
        ' path is CommonApplicationData joined by plain concatenation with the AllVersionFileDir
        ' and AllVersionFile settings. A missing setting or file returns False. A file without the
        ' key returns True with dranolixDir empty.
        Dim blnRetCode As Boolean = False
        Dim sDranolixVersionPath As String = String.Empty
        Dim srcStr As String = String.Empty

        Try
            LogInfo("DRANOLIX インストールディレクトリ取得（dranolix_version.config ファイルから取得）：開始")

            ' Reset so that the early False returns leave it empty.
            dranolixDir = String.Empty

            '【基本フォルダ】の構成ファイルディレクトリを取得
            sDranolixVersionPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

            ' アプリケーション構成ファイルから取得した DRANOLIX インストール情報の
            ' ファイル格納先ディレクトリを文字列連結
            If Not String.IsNullOrEmpty(SuperForm.getConfigStr("AllVersionFileDir")) Then    ' \CashRadar4S\
                ' Example: "<CommonApplicationData>" & "\CashRadar4S\" & "dranolix_version.config"
                ' gives the full file path, so the directory setting needs a "\" at both ends.
                sDranolixVersionPath &= SuperForm.getConfigStr("AllVersionFileDir").ToString
            Else
                Exit Function
            End If

            ' アプリケーション構成ファイルから取得した DRANOLIX インストールバージョンの
            ' ファイル名を文字列連結
            If Not String.IsNullOrEmpty(SuperForm.getConfigStr("AllVersionFile")) Then       ' dranolix_version.config
                sDranolixVersionPath &= SuperForm.getConfigStr("AllVersionFile").ToString
            Else
                Exit Function
            End If

            LogInfo(String.Format("取得元ファイル：{0}", sDranolixVersionPath))


            ' DRANOLIX インストールバージョンファイルを読み込む
            If Not File.Exists(sDranolixVersionPath) Then
                ' A missing version file returns False, which DeleteModules turns into an error
                ' before any deletion.
                Exit Function
            End If

            Using sr As New StreamReader(sDranolixVersionPath), _
                  xtr As New XmlTextReader(sr)
                ' 外部エンティティを解決しない
                xtr.XmlResolver = Nothing
                ' Reads node by node, and MoveToContent skips whitespace, comments and processing
                ' instructions so the element test sees the next content node. The first add
                ' element whose key is app_install_dir with a non-empty value wins, and Exit While
                ' stops reading.
                While xtr.Read()
                    xtr.MoveToContent()
                    ' ノードの種類が要素の時
                    If xtr.NodeType = XmlNodeType.Element Then
                        ' 要素に属性がある時 ([例]<HOGE param01="foo" param02="bar">)
                        If xtr.HasAttributes Then
                            If xtr.Name = "add" Then
                                For i As Integer = 0 To xtr.AttributeCount - 1

                                    xtr.MoveToAttribute("key")
                                    If xtr.Value = "app_install_dir" Then
                                        xtr.MoveToAttribute("value")
                                        ' An add element with this key but an empty value is
                                        ' passed over and reading goes on, so a later non-empty
                                        ' entry can still be used.
                                        If Not xtr.Value = String.Empty Then
                                            dranolixDir = xtr.Value
                                            Exit While
                                        End If
                                    End If
                                Next
                            End If

                        End If
                    End If
                End While
                sr.Close()
                xtr.Close()
            End Using

            LogInfo(String.Format("取得値：{0}", dranolixDir))

            '成功終了
            blnRetCode = True

        Catch ex As Exception
            LogError("DRANOLIX インストールディレクトリ取得時エラー：" & ex.Message)
            blnRetCode = False

        Finally
            LogInfo("DRANOLIX インストールディレクトリ取得（dranolix_version.config ファイルから取得）：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "指定フォルダ以下の全ファイル取得"
    ''' <summary>指定フォルダ以下の全ファイル取得</summary>
    ''' <param name="targetDir">取得するファイル格納場所</param>
    ''' <param name="searchPattern">取得するファイルの検索パターン</param>
    ''' <param name="fileList">取得する ファイル一覧 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function GetAllFiles(ByVal targetDir As String, _
                                 ByVal searchPattern As String, _
                                 ByRef fileList As ArrayList) As Boolean
        Dim blnRetCode As Boolean = False
        Dim files() As String

        Try
            LogInfo("指定フォルダ以下の全ファイル取得：開始")

            ' ArrayList の初期化
            fileList.Clear()

            ' フォルダ内検索対象の全ファイル取得
            files = System.IO.Directory.GetFiles(targetDir, searchPattern, System.IO.SearchOption.AllDirectories)

            ' ファイルリストを ArrayList へ入れる
            fileList.AddRange(files)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)

        Finally
            ' The result comes from the list size alone: True when at least one file was found,
            ' False for a folder without files or when GetFiles threw after the list was cleared.
            ' fileList must not be Nothing.
            If fileList.Count = 0 Then
                blnRetCode = False
            Else
                blnRetCode = True
            End If
            LogInfo("指定フォルダ以下の全ファイル取得：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "削除対象外ファイル一覧取得処理"
    ''' <summary>削除対象外ファイル一覧取得処理</summary>
    ''' <param name="dranolixDir">置換対象の DRANOLIX のディレクトリ</param>
    ''' <param name="exclusionList">取得する 削除対象外ファイル一覧 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks>アプリケーション構成ファイル(app.config)から取得、返却する。</remarks>
    Private Function GetDeleteExclusionList(ByVal dranolixDir As String, _
                                            ByRef exclusionList As ArrayList) As Boolean
        ' Builds the list of files that must not be deleted. app.config gives ExclusionFileCount
        ' and then ExclusionFile1 to ExclusionFileN. Each value is a search pattern matched in
        ' every folder under dranolixDir, so wildcards work: "*.lic" would keep every .lic file in the
        ' install tree. A count of 0 gives an empty list and True. A missing or non-numeric count,
        ' or a missing ExclusionFileN, gives False.
        Dim blnRetCode As Boolean = False
        Dim diDranolixInstall As DirectoryInfo
        Dim fiExclusionFile() As FileInfo
        Dim srcStr As String = String.Empty
        Dim theAttribute As String = String.Empty

        Try
            LogInfo("削除対象外ファイルリスト取得：開始")

            ' ArrayList の初期化
            exclusionList.Clear()

            ' CR4Sのインストール場所を取得
            diDranolixInstall = New DirectoryInfo(dranolixDir)

            ' アプリケーション構成ファイルから削除対象外ファイル一覧の数を取得
            If Not GetAppSettings("ExclusionFileCount", theAttribute) Then
                Exit Function
            End If

            ' CInt is evaluated once when the loop starts, so reusing theAttribute for the file
            ' values does not change the bound. Example: a count of '2' reads ExclusionFile1 and
            ' ExclusionFile2.
            For i As Integer = 1 To CInt(theAttribute)
                ' アプリケーション構成ファイルから削除対象外ファイル一覧のファイルデータを数を取得
                If GetAppSettings("ExclusionFile" & i.ToString, theAttribute) Then
                    srcStr = theAttribute
                Else
                    Exit Function
                End If

                ' 削除対象外ファイルを取得・削除
                If Not String.IsNullOrEmpty(srcStr) Then
                    '格納されている全てのファイルに対しても実行する。
                    fiExclusionFile = diDranolixInstall.GetFiles(srcStr, SearchOption.AllDirectories)
                    ' FullName gives absolute paths rooted at dranolixDir, which DeleteModules
                    ' compares as exact strings with the mapped module paths.
                    For ii As Integer = 0 To fiExclusionFile.Count - 1
                        exclusionList.Add(fiExclusionFile(ii).FullName)
                    Next
                End If

            Next

            blnRetCode = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
            blnRetCode = False
        Finally
            LogInfo("削除対象外ファイルリスト取得：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "除却されるがバージョン２．２時点で存在するファイル一覧取得処理"
    ''' <summary>除却されるがバージョン２．２時点で存在するファイル一覧取得処理</summary>
    ''' <param name="dranolixDir">置換対象の DRANOLIX のディレクトリ</param>
    ''' <param name="retirementList">取得する 除却される一覧取得処理 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks>アプリケーション構成ファイル(app.config)から取得、返却する。</remarks>
    Private Function GetRetirementList(ByVal dranolixDir As String, _
                                       ByRef retirementList As ArrayList) As Boolean
        ' Follows the same settings pattern as GetDeleteExclusionList with RetirementFileCount and
        ' RetirementFile1 to RetirementFileN. Each file under dranolixDir that matches a listed
        ' pattern is returned as an absolute path and deleted even when the module table does not
        ' list it. A count of 0 gives an empty list and True; a missing count or entry, or a count
        ' CInt cannot convert, gives False.
        Dim blnRetCode As Boolean = False
        Dim diDranolixInstall As DirectoryInfo
        Dim fiRetirementFile() As FileInfo
        Dim srcStr As String = String.Empty
        Dim theAttribute As String = String.Empty

        Try
            LogInfo("削除が必要な除却済みファイルリスト取得：開始")

            ' ArrayList の初期化
            retirementList.Clear()

            ' CR4Sのインストール場所を取得
            diDranolixInstall = New DirectoryInfo(dranolixDir)

            ' アプリケーション構成ファイルから除却される一覧の数を取得
            If Not GetAppSettings("RetirementFileCount", theAttribute) Then
                Exit Function
            End If

            ' The bound is fixed when the loop starts, as in GetDeleteExclusionList.
            For i As Integer = 1 To CInt(theAttribute)
                ' アプリケーション構成ファイルから除却される一覧のファイルデータを数を取得
                If GetAppSettings("RetirementFile" & i.ToString, theAttribute) Then
                    srcStr = theAttribute
                Else
                    Exit Function
                End If

                ' 除却される一覧を取得・削除
                If Not String.IsNullOrEmpty(srcStr) Then
                    '格納されている全てのファイルに対しても実行する。
                    fiRetirementFile = diDranolixInstall.GetFiles(srcStr, SearchOption.AllDirectories)

                    For ii As Integer = 0 To fiRetirementFile.Count - 1
                        retirementList.Add(fiRetirementFile(ii).FullName)
                    Next
                End If

            Next

            blnRetCode = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
            blnRetCode = False
        Finally
            LogInfo("削除が必要な除却済みファイルリスト取得：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "ファイルの削除処理"
    ''' <summary>指定ファイル削除処理</summary>
    ''' <param name="filePath">指定ファイルのファイルパス</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function DeleteFile(ByVal filePath As String) As Boolean

        ' Success means the file is gone afterwards, not that Delete ran. A path that never
        ' existed returns True, and a file whose delete threw but still exists returns False.
        Dim blnRetCode As Boolean = False
        Dim currentDir As String = String.Empty

        Try
            LogDebug("指定ファイル削除（ReadOnly 属性がある場合は解除してから削除）：開始")

            currentDir = System.Environment.CurrentDirectory

            ' 指定ファイルパスが存在した場合、
            If File.Exists(filePath) Then

                ' ---NOWRITE---属性フラグと他の属性を付与している場合があるため論理和%で検出
                ' ---NOWRITE---がある場合は解除する。
                If ((File.GetAttributes(filePath) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                    ' Clears only the ReadOnly bit, as in DeleteDirectry, since File.Delete
                    ' refuses a read-only file.
                    System.IO.File.SetAttributes(filePath, System.IO.File.GetAttributes(filePath) Xor FileAttributes.ReadOnly)
                End If

                ' 指定ファイルパスのファイルを削除
                File.Delete(filePath)
            End If
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
        Finally
            ' Checked again in Finally so the result matches the disk after an exception too.
            If File.Exists(filePath) Then
                blnRetCode = False
                LogWarn("ファイル削除失敗：" & filePath)
            Else
                blnRetCode = True
                LogInfo("ファイル削除成功：" & filePath)
            End If

            ' カレントディレクトリを元に戻す
            If Not String.IsNullOrEmpty(currentDir) Then
                System.Environment.CurrentDirectory = currentDir
            End If
            LogDebug("指定ファイル削除（ReadOnly 属性がある場合は解除してから削除）：終了")

        End Try
        Return blnRetCode

    End Function
#End Region

#Region "アプリケーション構成ファイルからの値取得"
    ''' <summary>アプリケーション構成ファイルからの値取得</summary>
    ''' <param name="key">取得するアプリケーション構成ファイルのキー</param>
    ''' <param name="value">取得するアプリケーション構成ファイルのキーに対応する値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Private Function GetAppSettings(ByVal key As String, _
                                    ByRef value As String) As Boolean

        ' Reads one appSettings entry and treats missing and empty alike: value becomes
        ' String.Empty, an error is logged, and False is returned.
        Dim blnRetCode As Boolean = False
        Dim currentDir As String = String.Empty

        Try
            LogDebug("アプリケーション構成ファイルからの値取得：開始")

            ' Logs the caller's old value of the ByRef argument, before the lookup replaces it.
            LogDebug(String.Format("取得値【key】{0}【value】{1}", key, value))
            value = System.Configuration.ConfigurationManager.AppSettings(key)

            ' アプリケーション構成ファイルから値取得が失敗だった場合はから文字を設定して例外
            If String.IsNullOrEmpty(value) Then
                ' Turns a Nothing from AppSettings into String.Empty, so callers never get Nothing
                ' back.
                value = String.Empty
                Throw New Exception("アプリケーション構成ファイルからの取得失敗：" & key)
            End If
            blnRetCode = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" & _
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & _
                     "【エラーメッセージ】" & ex.Message & _
                     "【StackTrace】" & ex.StackTrace)
            blnRetCode = False
        Finally
            LogDebug("アプリケーション構成ファイルからの値取得：終了")
        End Try

        Return blnRetCode

    End Function
#End Region

#Region "OS 情報取得処理"
    ''' <summary>OS 情報取得処理</summary>
    ''' <param name="osInfo">取得する OS の情報 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Public Function GetOsInformation(ByRef osInfo As String) As Boolean
        ' Builds one line from WMI and the registry in the form caption/SPn/NNNMB/processor name.
        ' Parts that are missing are left out, and the processor part is added even when WMI gives
        ' nothing.
        Dim blnRetCode As Boolean = False
        Dim moc As Management.ManagementObjectCollection
        Dim mo As Management.ManagementObject
        Dim oRegKey As RegistryKey
        Dim processNameString As String = String.Empty

        Try
            LogInfo("OS 情報取得：開始")

            ' OS 情報の初期化
            osInfo = String.Empty

            ' OS 名やサービスパック、物理メモリの量を取得
            '   Win32_OperatingSystem クラス
            '   使用プロパティ
            '       Caption 製品名。
            '       CSDVersion Microsoft Windows Service Packのバージョンを含む文字列。
            '       TotalVisibleMemorySize 使用可能な物理メモリの量 (単位は KB)
            LogInfo("Win32_OperatingSystem クラスからOS情報取得開始")
            Using mc As New Management.ManagementClass("Win32_OperatingSystem")
                Try
                    ' Each instance's Caption assigns rather than appends, so the text restarts
                    ' with every instance that has a caption; the service pack and memory are
                    ' appended after it.
                    moc = mc.GetInstances()
                    If moc Is Nothing Then
                        GoTo GET_PROCESSOR_INFO
                    End If

                    For Each mo In moc
                        If mo("Caption") IsNot Nothing Then
                            ' OS名
                            osInfo = mo("Caption").ToString & "/"
                        End If

                        ' 'Service Pack 3' is shortened to 'SP3' and followed by '/'.
                        If mo("CSDVersion") IsNot Nothing Then
                            ' サービスパック番号
                            osInfo = osInfo & mo("CSDVersion").ToString.Replace("Service Pack ", "SP") & "/"
                        End If

                        ' TotalVisibleMemorySize is in KB, and integer division by 1024 gives MB:
                        ' 2096632 \ 1024 = 2047, giving '2047MB/'. CInt throws for a value beyond
                        ' Int32, which makes the method return False.
                        If mo("TotalVisibleMemorySize") IsNot Nothing Then
                            ' 物理メモリの量
                            osInfo = osInfo & (CInt(mo("TotalVisibleMemorySize")) \ 1024).ToString & "MB/"
                        End If
                    Next

                    LogDebug("OS名, サービスパック, メモリ：" & osInfo)
                Catch ex As Exception
                    ' OS 情報の取得に失敗した場合は例外
                    Throw ex
                Finally
                    mc.Dispose()
                End Try
            End Using

' Reached after the WMI block, or directly when GetInstances returned Nothing.
GET_PROCESSOR_INFO:

            ' プロセッサ名を取得
            '   レジストリ  [HARDWARE\DESCRIPTION\System\CentralProcessor\0]
            '     valueName [ProcessorNameString]
            LogDebug("レジストリ「HARDWARE\DESCRIPTION\System\CentralProcessor\0\」からプロセッサ情報取得開始")

            ' OSのCPU種類のみを取得するのに使用
            oRegKey = Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0\", False)

            ' Processor 0 only. A missing key or value adds an empty string, and the method still
            ' returns True.
            If Not IsNothing(oRegKey) Then
                processNameString = oRegKey.GetValue("ProcessorNameString", String.Empty).ToString
                oRegKey.Close()
            End If

            LogDebug("プロセッサ名：" & processNameString)

            ' プロセッサ名取得が失敗の場合は空文字を格納して処理
            osInfo = osInfo & processNameString

            LogDebug("OS情報：" & osInfo)

            ' 成功終了
            blnRetCode = True

        Catch ex As Exception
            LogError("OS情報取得時エラー：" & ex.Message)
            blnRetCode = False

        Finally
            LogInfo("OS 情報取得：終了")

        End Try

        Return blnRetCode

    End Function
#End Region

#Region ".NET Framework バージョン取得処理"
    ''' <summary>.NET Framework バージョン取得処理</summary>
    ''' <param name="dotNetInfo">取得する .NET Framework の情報 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Public Function GetDotNetFrameworkInformation(ByRef dotNetInfo As String) As Boolean


        ' Builds a '/'-separated list of installed .NET Framework versions from the registry:
        ' first the 1.0 entry, if any, then each NDP subkey marked as installed, with ' SPn' where
        ' a service pack is recorded.
        Dim blnRetCode As Boolean = False
        Dim oRegKey As RegistryKey
        Dim oRegKeySub As RegistryKey
        Dim theAttribute As String = String.Empty
        Dim allSubKeys() As String

        Try
            LogInfo(".NET Framework バージョン取得（レジストリから取得）：開始")

            ' 上記取得した値を初期化
            dotNetInfo = String.Empty
            ' The two Active Setup keys are tried in order for the 1.0 version text, and the first
            ' with a non-empty Version is used.
            allSubKeys = New String() {REG_DOTNET_SP_10_A, REG_DOTNET_SP_10_B}
            ' レジストリキー[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\Full\v1.0.3705\1041]
            ' を準備する
            ' ※ SP が付随しているため v1.0.3705 の [HARDWARE～1033～] の後ろのSPを表示できない。
            ' （SPのバージョンは詳細がなく SP0 と表示されるため）
            oRegKey = Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP_10, False)

            If Not IsNothing(oRegKey) Then
                ' [Install]　v1.0.3705 インストール状態：1 インストール 0 未インストール
                theAttribute = oRegKey.GetValue(REG_DOTNET_INSTALL, String.Empty).ToString
                oRegKey.Close()

                ' GetValue(...).ToString turns a DWORD 1 into '1'. A missing Install value reads
                ' as the empty default and skips the 1.0 step.
                If theAttribute = "1" Then
                    Dim intI10 As Integer = 0

                    Do
                        ' サブキーから値を取得
                        ' ※ REG_DOTNET_SP_10_A 又は REG_DOTNET_SP_10_B を指定
                        ' [Version] バージョン
                        oRegKey = Registry.LocalMachine.OpenSubKey(allSubKeys(intI10), False)

                        If Not IsNothing(oRegKey) Then
                            ' バージョン情報の取得処理　取得文字列は v1.03705.0[.0],v1.03705.1,v1.03705.2
                            ' OR nullを""、SP1の際は".1"だけなので整形
                            theAttribute = oRegKey.GetValue(REG_DOTNET_VERSION, String.Empty).ToString
                            oRegKey.Close()

                            ' Example: a Version of '1.0.3705.2' does not end in '0', so its last
                            ' two characters are cut and ' SP2' added, giving 'v1.0.3705 SP2/'.
                            ' '1.0.3705.0' gives 'v1.0.3705/'.
                            If Not theAttribute.Equals(String.Empty) Then
                                ' レジストリキー[Version]　に値が格納されている場合は処理
                                If Strings.Right(theAttribute, 1) = "0" Then
                                    ' 格納していてバージョンが[XXXX\v1.0.3705.0]
                                    ' レジストリキー[Version]　の末尾の[.0]を削除して格納
                                    theAttribute = theAttribute.Substring(0, theAttribute.Length - 2)
                                Else
                                    ' バージョン為SPだけの最後の文字
                                    ' レジストリキー[Version]　末尾にSP以降の数字を追加して格納
                                    theAttribute = theAttribute.Substring(0, theAttribute.Length - 2) & _
                                                   Space(1) & "SP" & _
                                                   Strings.Right(theAttribute, 1)
                                End If

                                ' レジストリキー[Version]　に v を付与して格納
                                dotNetInfo = "v" & theAttribute & "/"
                                Exit Do
                            End If
                        End If
                        ' intI10 runs 0 then 1, matching the two keys in allSubKeys. An empty or
                        ' missing Version moves on to the next key.
                        intI10 += 1
                    Loop While intI10 <= 1
                End If
            End If

            ' レジストリキー[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP]
            ' を準備する
            ' 各 [version] を取得する方法
            '   例:)　Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP", False).GetSubKeyNames()
            oRegKey = Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP, False)

            ' キーが取得できた場合はループ
            ' ※ 2009.12.18時点 .NET Framework 3.5 までインストールできることを確認
            If Not IsNothing(oRegKey) Then
                ' allSubKeys is reused for the NDP subkey names, e.g. 'v2.0.50727' or 'v3.5'.
                allSubKeys = oRegKey.GetSubKeyNames

                ' True is returned only when the NDP key exists with at least one subkey. A 1.0
                ' entry alone still gives False, though dotNetInfo keeps it.
                If allSubKeys.Count > 0 Then
                    For intI As Integer = 0 To allSubKeys.Length - 1
                        ' サブキー[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\vX.X.XXXXX]を準備する。
                        ' ※ REG_DOTNET_SETUP には[NET Framework Setup\NDP\]までが入っている。
                        oRegKeySub = Registry.LocalMachine.OpenSubKey(REG_DOTNET_SETUP & allSubKeys(intI), False)

                        If Not IsNothing(oRegKeySub) Then
                            ' レジストリキー[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\NET Framework Setup\NDP\vX.X.XXXXX]
                            ' にある値をサブキーから値を取得
                            ' ※ [vX.X.XXXXX]には[v2.0.XXXX] or [v3.0], [v3.5]
                            ' [Install]　インストール状態：1 インストール [それ以外("" or 0)] 未インストール
                            theAttribute = oRegKeySub.GetValue(REG_DOTNET_INSTALL, String.Empty).ToString
                            ' Subkeys whose Install value is not '1', including those without one,
                            ' add nothing.
                            If theAttribute = "1" Then
                                ' バージョン情報の取得処理
                                ' [Version] バージョン
                                theAttribute = oRegKeySub.GetValue(REG_DOTNET_VERSION, String.Empty).ToString

                                ' レジストリキー[Version]　に値が格納されている場合は処理
                                ' [Version]の値が[0]か [] の場合は[vX.X.XXXXX]にする
                                ' [Version]の値が[0]か [] 以外の場合は[vX.X]にする
                                If theAttribute = "0" OrElse theAttribute = String.Empty Then
                                    '　[Version]の値が[0]か [] 場合はサブキーの値(vX.X.XXXXX)をバージョンに設定
                                    theAttribute = allSubKeys(intI)
                                Else
                                    '　[Version]の値が[0]か [] 以外の場合はサブキーの値に[v]を付与して設定(vX.X)
                                    theAttribute = "v" & theAttribute
                                End If
                                ' A Version of '3.5.1' becomes 'v3.5.1'. A Version of '0' or none
                                ' falls back to the subkey name itself, which already starts with
                                ' 'v'.
                                dotNetInfo = dotNetInfo & theAttribute

                                'サービスパック情報の取得処理
                                ' [SP] サービスパック
                                theAttribute = oRegKeySub.GetValue(REG_DOTNET_SP, String.Empty).ToString
                                ' An SP of '1' becomes ' SP1'; '0' or none adds nothing.
                                If theAttribute = "0" OrElse theAttribute = String.Empty Then
                                    ' [SP]の値が[0]の場合はサービスパック情報の追加を行わない為空
                                    theAttribute = String.Empty
                                Else
                                    ' [SP]の値が[0]以外の場合は値の前に[SP]を付与せて設定
                                    theAttribute = Space(1) & "SP" & theAttribute
                                End If
                                ' The '/' depends on the subkey's position, not on whether later
                                ' subkeys are installed, so a skipped last subkey leaves a
                                ' trailing '/'. Example: v2.0.50727 installed with no Version and
                                ' SP 2, followed by v3.0 not installed, gives 'v2.0.50727 SP2/'.
                                dotNetInfo = dotNetInfo & theAttribute & _
                                             IIf(intI < (allSubKeys.Length - 1), "/", String.Empty).ToString
                            End If
                            oRegKeySub.Close()
                        End If
                    Next

                    ' 成功終了
                    blnRetCode = True
                End If
                oRegKey.Close()
            End If

        Catch ex As Exception
            LogError(".NET Framework バージョン情報取得エラー" & ex.Message)
            blnRetCode = False

        Finally
            LogInfo(".NET Framework バージョン取得（レジストリから取得）：終了")
        End Try

        Return blnRetCode
    End Function
#End Region

#Region "DRANOLIX バージョン取得処理"
    ''' <summary>DRANOLIX バージョン取得処理</summary>
    ''' <param name="dranolixInfo">取得する DRANOLIX の情報 返り値</param>
    ''' <returns>Boolean 実行結果（True : 成功、False : 失敗）</returns>
    ''' <remarks></remarks>
    Public Function GetDranolixVersionInformation(ByRef dranolixInfo As String) As Boolean

        ' Same file and rules as GetDranolixInstalledPath, with key "all_version". An absent key
        ' returns True with dranolixInfo empty, which is then sent to the server as it is.
        Dim blnRetCode As Boolean = False
        ' As in GetDranolixInstalledPath, a missing setting or file returns False before the file
        ' is read, and this lookup runs for both repair and uninstall through
        ' UpdatePcKanriJyouhou.
        Dim sDranolixVersionPath As String = String.Empty
        Dim srcStr As String = String.Empty

        Try
            LogInfo("DRANOLIX バージョン取得（dranolix_version.config ファイルから取得）：開始")

            ' DRANOLIX バージョン情報の初期化
            dranolixInfo = String.Empty

            '【基本フォルダ】の場所を取得する
            sDranolixVersionPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

            ' アプリケーション構成ファイルから取得した DRANOLIX インストール情報の
            ' ファイル格納先ディレクトリを文字列連結
            If Not String.IsNullOrEmpty(SuperForm.getConfigStr("AllVersionFileDir")) Then
                sDranolixVersionPath &= SuperForm.getConfigStr("AllVersionFileDir").ToString
            Else
                Exit Function
            End If

            ' アプリケーション構成ファイルから取得した DRANOLIX インストールバージョンの
            ' ファイル名を文字列連結
            If Not String.IsNullOrEmpty(SuperForm.getConfigStr("AllVersionFile")) Then
                sDranolixVersionPath &= SuperForm.getConfigStr("AllVersionFile").ToString
            Else
                Exit Function
            End If

            ' DRANOLIX インストールバージョンファイルが存在している場合、ファイルの存在を判定
            If Not File.Exists(sDranolixVersionPath) Then
                Exit Function
            End If

            ' DRANOLIX インストールバージョンファイルが存在している場合、ファイル内容を取得する
            ' StreamReader で XmlTextReader を展開してデータを取得する。
            Using sr As New StreamReader(sDranolixVersionPath), _
                  xtr As New XmlTextReader(sr)
                ' 外部エンティティを解決しない
                xtr.XmlResolver = Nothing
                While xtr.Read()
                    xtr.MoveToContent()
                    ' ノードの種類が要素の時
                    If xtr.NodeType = XmlNodeType.Element Then
                        ' 要素に属性がある時 ([例]<HOGE param01="foo" param02="bar">)
                        If xtr.HasAttributes Then
                            If xtr.Name = "add" Then
                                For i As Integer = 0 To xtr.AttributeCount - 1

                                    xtr.MoveToAttribute("key")
                                    If xtr.Value = "all_version" Then
                                        xtr.MoveToAttribute("value")

                                        ' An empty value is passed over, and reading goes on to
                                        ' later add elements.
                                        If Not xtr.Value = String.Empty Then
                                            dranolixInfo = xtr.Value
                                            Exit While
                                        End If
                                    End If

                                Next
                            End If

                        End If
                    End If

                End While
                xtr.Close()
                sr.Close()
            End Using

            ' 成功終了
            blnRetCode = True

        Catch ex As Exception
            LogError(" DRANOLIX バージョン取得時エラー：" & ex.Message)
            blnRetCode = False

        Finally
            LogInfo("DRANOLIX バージョン取得（dranolix_version.config ファイルから取得）：終了")
        End Try

        Return blnRetCode
    End Function

#End Region

#Region "スプラッシュ画面表示処理"
    ''' <summary>
    ''' Shows the splash only when it is not already shown. DoEvents processes pending window
    ''' messages so the splash is painted before the following checks run on the same thread.
    ''' </summary>
    Private Sub SplashShow()
        If Not IsSplashShowing Then
            Try
                LogInfo("スプラッシュ画面を表示します。")
                ' スプラッシュ表示
                SplashForm.Text = _AppName
                SplashForm.Show()
                ' Set only after Show succeeded. If Show throws, the flag stays False and later
                ' SplashHide calls do nothing.
                IsSplashShowing = True

                ' 表示する場合は this フォームの最前面固定を解除しないと表示されない。
                Windows.Forms.Application.DoEvents()

            Catch ex As Exception
                LogError("スプラッシュ画面表示時エラー：" & ex.Message)
            Finally
                LogInfo("スプラッシュ画面を表示しました。")
            End Try
        Else
            ' 暗黙的な Exit Sub （戻り値が無いため）
        End If
    End Sub
#End Region

#Region "スプラッシュ画面非表示処理"
    ''' <summary>
    ''' An Optional Integer defaulting to Nothing is 0, and 'Not sleepTime = Nothing' tests for
    ''' non-zero. SplashHide(3000) pumps messages, waits three seconds on this thread and then
    ''' closes; SplashHide() closes at once and then pumps messages.
    ''' </summary>
    Private Sub SplashHide(Optional ByVal sleepTime As Integer = Nothing)
        If IsSplashShowing Then
            Try
                LogInfo("スプラッシュ画面を非表示にします。")
                If Not sleepTime = Nothing Then
                    ' スプラッシュ強制終了により未表示が発生する現象への対策
                    '(この処理を行わないとスプラッシュが表示しない場合がある)
                    Application.DoEvents()
                    Threading.Thread.Sleep(sleepTime)
                    SplashForm.Close()
                Else
                    SplashForm.Close()
                    Application.DoEvents()
                End If


                ' Cleared only when Close did not throw; after an exception the flag stays True
                ' and the next SplashHide tries again.
                IsSplashShowing = False
            Catch ex As Exception
                LogError("スプラッシュ画面非表示時エラー：" & ex.Message)
            Finally
                LogInfo("スプラッシュ画面を非表示にしました。")
            End Try
        Else
            ' 暗黙的な Exit Sub （戻り値が無いため）
        End If

    End Sub
#End Region

#Region "接続先切替アプリケーション起動処理"
    ''' <summary>
    ''' 接続先切替アプリケーション起動処理
    ''' </summary>
    ''' <param name="nextDcType">次に接続するデータセンター区分（Sorry 状態の解析結果にて取得）</param>
    ''' <returns>True:起動に成功,False:起動失敗</returns>
    ''' <remarks>接続先切替アプリケーション終了まで処理は待機</remarks>
    Private Function ExecuteConfigChanger(ByVal nextDcType As SorryStatusCheck.DCType) As Boolean

        ' Runs the program named by the ExecConfigChanger setting from this assembly's folder,
        ' with 'Primary' or 'Secondary' as argument, and waits for it. Success means that program
        ' exited with 0.
        Dim blnIsSuccess As Boolean = False
        Dim exeName As String = String.Empty
        Dim protocolCode As String = String.Empty
        Dim intReturnCode As Integer = 1

        Try
            LogInfo("接続先切替アプリケーション起動：開始")

            If Not GetAppSettings("ExecConfigChanger", exeName) Then
                Throw New Exception("接続先切替アプリケーションEXE名取得失敗")
            End If

            '起動形式「実行パス＋exe名 引数」を作成する
            exeName = System.IO.Path.GetDirectoryName( _
                      System.Reflection.Assembly.GetExecutingAssembly.Location _
                      ) & "\" & exeName

            '起動引数編集
            Select Case nextDcType
                Case SorryStatusCheck.DCType.Primary
                    protocolCode = "Primary"
                Case SorryStatusCheck.DCType.Secondary
                    protocolCode = "Secondary"
                Case Else
                    '存在しないケースであるが安全のため、Primaryを設定
                    protocolCode = "Primary"
            End Select

            LogDebug("    起動アプリケーション：" & exeName)
            LogDebug("    引数：" & protocolCode)

            '接続先切替アプリケーションの起動と実行結果を待機
            Dim p As Process = Process.Start(exeName, protocolCode)
            ' WaitForExit blocks this thread with no timeout until the program ends. The exit code
            ' is read before the Process object is disposed.
            p.WaitForExit()
            intReturnCode = p.ExitCode
            p.Dispose()
            LogInfo("接続先切替アプリケーションRC：" & intReturnCode)

            ' Any non-zero code returns False without a message box; only a launch or wait error
            ' shows UTL_E20019.
            If intReturnCode = 0 Then
                blnIsSuccess = True
            End If

        Catch ex As Exception
            blnIsSuccess = False
            LogError("接続先切替アプリケーション起動時エラー：" & ex.Message)
            messageTitle("UTL_E20019", TITLE_DIALOG, "接続先切替アプリケーション")

        Finally
            LogInfo("接続先切替アプリケーション起動：終了")
        End Try

        Return blnIsSuccess
    End Function
#End Region

#End Region

#Region "その他"
    'Logのユーザ部分用
    Private Sub LogDebug(ByVal message As String)
        ' The four wrappers tag each entry with this class's namespace and the user_kanriUserId
        ' entry of _ActiveKanriInfo, which Main sets to a placeholder before logging starts.
        Logger.AppLog.Debug(Me.GetType.Namespace, Me._ActiveKanriInfo("user_kanriUserId"), message)
    End Sub
    Private Sub LogError(ByVal message As String)
        Logger.AppLog.Error(Me.GetType.Namespace, Me._ActiveKanriInfo("user_kanriUserId"), message)
    End Sub
    Private Sub LogInfo(ByVal message As String)
        Logger.AppLog.Info(Me.GetType.Namespace, Me._ActiveKanriInfo("user_kanriUserId"), message)
    End Sub
    Private Sub LogWarn(ByVal message As String)
        Logger.AppLog.Warn(Me.GetType.Namespace, Me._ActiveKanriInfo("user_kanriUserId"), message)
    End Sub
#End Region

#Region "一括設定標準画面用INIファイル取得処理"
    ''' <summary>
    ''' 一括設定標準画面用INIファイル取得処理
    ''' </summary>
    ''' <param name="ini_kanriInfo">ログインユーザー情報</param>
    ''' <remarks>LogicFactoryへ移行する場合は処理修正必須</remarks>
    Private Shared Sub SetDisplayColor(ByVal ini_kanriInfo As Hashtable)

        ' Works only from its argument, not from instance fields. The five config values go
        ' straight to ConfigWriter.Initialize, and both Read and DisplayColor.SetDisplayColor are
        ' keyed by the user ID.
        Dim iniStr As String = String.Empty

        ConfigWriter.Initialize(SuperForm.getConfigStr("LocalConfig"), _
                                SuperForm.getConfigStr("UTL_DisplayColor.xml"), _
                                SuperForm.getConfigStr("CONF_ROOT"), _
                                SuperForm.getConfigStr("DisplayColor"), _
                                SuperForm.getConfigStr("ColorPattern"))

        ' ini_kanriInfo must hold user_kanriUserId: ToString on a missing entry throws, and Main's
        ' handler turns that into the startup error box.
        iniStr = ConfigWriter.Read(ini_kanriInfo("user_kanriUserId").ToString)

        DisplayColor.SetDisplayColor(ini_kanriInfo("user_kanriUserId").ToString, iniStr)

    End Sub
#End Region

#Region "[ 内部処理 ]"

#Region "アプリケーションインストールディレクトリパス取得処理"
    ''' <summary>アプリケーションインストールディレクトリパス取得処理</summary>
    ''' <returns>インストールディレクトリパス</returns>
    ''' <remarks>インストールディレクトリパスが取得出来ない場合は Nothing</remarks>
    Private Function GetAppDirectoryPath() As String

        Dim retValue As String = String.Empty ' アプリケーションインストールディレクトリ


        ' Folder of the running executable, e.g. 'C:\X\bin' for 'C:\X\bin\tool.exe'. This can
        ' differ from the current directory and from the install path read from the version file.
        Return System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)

    End Function
#End Region

#Region "appディレクトリ名取得処理"
    ''' <summary>appディレクトリ名取得処理</summary>
    ''' <returns>appディレクトリ名</returns>
    ''' <remarks></remarks>
    Private Function GetAppDirectoryName() As String

        Dim retValue As String = String.Empty ' アプリケーションインストールディレクトリ

        ' Last segment of that folder, e.g. 'bin' for 'C:\X\bin'. GetModuleList uses it as the
        ' subfolder name under the install directory.
        Return System.IO.Path.GetFileName(GetAppDirectoryPath)

    End Function
#End Region

#End Region

End Class
