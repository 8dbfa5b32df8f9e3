' Entry point of the program-maintenance launcher: it reads the licence ID from the command line,
' configures logging, and checks the licence. It then runs two forms in turn and, when the second
' succeeds with arguments, passes those arguments in a temporary file to a separate updater
' process and waits for it. The forms report back only through the module properties
' EndTypeUTL3PM0101, EndTypeUTL3PM0102 and UTL3PM02_Args, which Main reads after each
' Application.Run returns. Each failure path sets Environment.ExitCode to -1 and leaves the Try.
' The code after the Try starts the login process only if ExitCode is still 0.
Imports UTL2LO03

Module FlowControlModule

#Region "定数定義"
    ''' <summary>
    ''' ダイアログ表示共通メッセージ
    ''' </summary>
    Private Const DialogTitle As String = "プログラムメンテナンス"

#End Region

#Region "変数定義"
#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' 更新対象のモジュールリストを格納する変数
    ''' </summary>
    Public Property ModuleList As Collection

    ''' <summary>UTL3PM0101終了区分プロパティ</summary>
    Public Property EndTypeUTL3PM0101 As EndTypeEnum

    ''' <summary>
    ''' UTL3PM0102終了区分プロパティ
    ''' </summary>
    Public Property EndTypeUTL3PM0102 As EndTypeEnum

    ''' <summary>UTL3PM02起動引数</summary>
    Public Property UTL3PM02_Args As String
#End Region

#Region "列挙体定義"
    ''' <summary>
    ''' SuccessEnd is 0, so an EndType property that is never assigned reads as success.
    ''' </summary>
    Public Enum EndTypeEnum
        ''' <summary>正常終了</summary>
        SuccessEnd = 0
        ''' <summary>キャンセル</summary>
        CancelEnd = 1
        ''' <summary>異常終了</summary>
        AbortEnd = 2
        ''' <summary>処理続行</summary>
        ContinueEnd = 3
        ''' <summary>システム更新</summary>
        SystemUpdateEnd = 4
    End Enum

#End Region

    ''' <summary>アプリケーションのエントリポイント</summary>
    <STAThread>
    Public Sub Main()

        '正常終了(Success)終了コード"0"を定義
        Dim RetCodeNormal As Integer = 0
        '異常終了(Abort)終了コード"-1"を定義
        Dim RetCodeError As Integer = -1
        'システム更新(Update)終了コード"1"を定義
        Dim RetCodeUpdate As Integer = 1

        'システムの正常終了時は0を返す
        System.Environment.ExitCode = RetCodeNormal

        ' ExitCode stays 0 only while every step succeeds. Each check below sets -1 and uses Exit
        ' Try rather than Return, so the login decision after End Try still runs.
        Try
            'コマンドライン引数
            Dim args_u() As String = My.Application.CommandLineArgs.ToArray()
            'コマンドライン引数（ライセンスID）
            Dim LicenceID As String

            'コマンドライン引数未指定時
            If args_u.Length = 0 Then
                ' This dialog appears before Logger.Configure has run, so this case is not logged
                ' through the configured logger.
                MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & Environment.NewLine & "[コマンドライン引数が不正です。]", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                '異常終了(Abort)終了コード"-1"を返す
                System.Environment.ExitCode = RetCodeError
                Exit Try
            Else
                LicenceID = args_u(0)
            End If

            'ロガーを構成
            Dim props As New Hashtable()
            'ログファイル保存パス
            props("DRANOLIX_Logfile_SavePath") = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
            'ライセンスID
            props("DRANOLIX_LICENSE_ID") = LicenceID

            'ロガー構成
            Logger.Configure(props)

            '■確認１：修正プログラムの更新対象判定
            Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "プログラムメンテナンス処理（更新対象判定）を開始します。")

            ' Creating the service builds and configures its SOAP proxy; a failure here, or in the
            ' version lookup, goes to the Catch.
            Dim webService As New ModuleListService()
            ' The total version is read before any update runs, and this same value is registered
            ' at the end.
            Dim recentTotalVer As String

            '最新の全体バージョンを検索
            recentTotalVer = webService.GetRecentTotalVersion()

            '■CASHRADAR PBシステムの起動が許可されているかを判定
            'ライセンス判定
            Dim i_ChkLicenceId As New ChkLicenceId
            If Not (i_ChkLicenceId.CheckLicenceId(New ModuleDownloadService, LicenceID)) Then
                'プログラムメンテナンスで失敗した為、異常終了(Abort)終了コード"-1"を返す
                System.Environment.ExitCode = RetCodeError
                Exit Try
            End If

            'リストがOKだったらUTL3PM0101を起動する
            Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "モジュールリスト取得開始")
            ' Application.Run shows the form and blocks until it closes; only afterwards is
            ' EndTypeUTL3PM0101 read.
            Application.Run(UTL3PM0101)

            Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "モジュールリスト取得終了")
            ' Only SuccessEnd continues. Cancel, Abort, Continue and SystemUpdate from the first
            ' form all reach the Else branch and end with -1.
            If EndTypeUTL3PM0101 = EndTypeEnum.SuccessEnd Then

                '■確認２：修正プログラムの更新
                Application.Run(UTL3PM0102)
                ' UTL3PM0102の終了区分が"正常終了"の場合
                If EndTypeUTL3PM0102 = EndTypeEnum.SuccessEnd AndAlso UTL3PM02_Args.Length <> 0 Then

                    '一時ファイルのフルパスを取得
                    Dim tempFilePath = My.Computer.FileSystem.GetTempFileName()
                    '一時ファイルに書き込む
                    Call My.Computer.FileSystem.WriteAllText(tempFilePath, UTL3PM02_Args, False)

                    Logger.AppLog.Debug("UTL3PM01", System.Environment.UserName,
                                        "一時ファイルにモジュール更新情報を記述しました。【一時ファイル】" & tempFilePath)

                    'プログラムメンテナンス機能（プログラム更新プロセス）のフルパス
                    Dim uidUpdateProcessPathData As String = String.Empty
                    ' The updater must sit in this executable's folder, under the file name set in
                    ' UTL3PM01_Update_Process.
                    uidUpdateProcessPathData = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) &
                                        "\" & My.Settings.UTL3PM01_Update_Process
                    'プログラムメンテナンス機能（プログラム更新プロセス）の存在チェック
                    If Not System.IO.File.Exists(uidUpdateProcessPathData) Then
                        Logger.AppLog.Error("UTL3PM01", System.Environment.UserName,
                                            "プログラムメンテナンス機能（モジュールダウンロード及び更新機能）が見つかりません。【起動対象プロセス情報】" & uidUpdateProcessPathData)

                        MessageBox.Show("プログラムメンテナンス機能を構成する一部のモジュールが見つかりません。" & Environment.NewLine & "サポートセンターへ連絡してください。",
                                        DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                        '異常終了(Abort)終了コード"-1"を返す
                        System.Environment.ExitCode = RetCodeError
                        Exit Try
                    End If

                    'プログラムメンテナンス機能（プログラム更新プロセス）のコマンドライン情報を生成する
                    Dim uidUpdateProcessCommandLine As String = String.Empty
                    ' The updater gets two space-separated arguments: the licence ID first, then
                    ' the temp file path.
                    uidUpdateProcessCommandLine = LicenceID & " " & tempFilePath

                    Logger.AppLog.Info("UTL3PM01", System.Environment.UserName,
                                       "モジュールダウンロード及び更新を開始します。【コマンドライン情報(Process / Argments)】" &
                                        uidUpdateProcessPathData & " / " & uidUpdateProcessCommandLine)
                    '一時ファイルと共に、プログラムメンテナンス機能（モジュール更新機能）を起動
                    Dim UTL3PM02Process As Process = System.Diagnostics.Process.Start(uidUpdateProcessPathData, uidUpdateProcessCommandLine)

                    'この後の処理は停止する
                    UTL3PM02Process.WaitForExit()

                    '更新対象判定画面で使用した一時ファイルを削除する
                    If My.Settings.UTL3PM01_Is_DeleteTempFileList = True Then
                        ' Deletion happens only after WaitForExit returns, so the file exists for
                        ' the updater's whole run. It also depends on
                        ' UTL3PM01_Is_DeleteTempFileList; when that is False, the file stays in
                        ' the temp folder.
                        Logger.AppLog.Debug("UTL3PM01", System.Environment.UserName, "一時ファイルを削除します。")
                        Call My.Computer.FileSystem.DeleteFile(tempFilePath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs,
                                                               Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                    End If

                    '起動戻り値
                    Select Case UTL3PM02Process.ExitCode
                        '正常終了
                        Case ProgramMaintenanceWebService.ReturnCodeEnum.Success
                            ' The updater's exit code maps onto this process's code: Success and
                            ' Continue give 0, UpDate gives 1, and UserCancel, AbnormalEnd or any
                            ' other value give -1.
                            System.Environment.ExitCode = RetCodeNormal
                            'キャンセル
                        Case ProgramMaintenanceWebService.ReturnCodeEnum.UserCancel
                            System.Environment.ExitCode = RetCodeError
                            '異常終了
                        Case ProgramMaintenanceWebService.ReturnCodeEnum.AbnormalEnd
                            System.Environment.ExitCode = RetCodeError
                            '処理継続
                        Case ProgramMaintenanceWebService.ReturnCodeEnum.Continue
                            System.Environment.ExitCode = RetCodeNormal
                            'システム更新中
                        Case ProgramMaintenanceWebService.ReturnCodeEnum.UpDate
                            ' For example, UpDate makes the code 1. That skips both the version
                            ' registration below and the login launch after End Try.
                            System.Environment.ExitCode = RetCodeUpdate
                        Case Else
                            System.Environment.ExitCode = RetCodeError
                    End Select

                    ' The registered value is the one read at startup, not one reported by the
                    ' updater. If this call throws, the Catch turns the code into -1.
                    If System.Environment.ExitCode = RetCodeNormal Then
                        ''最新の全体バージョンを端末管理テーブルに登録
                        Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "全体バージョンを端末管理テーブルに登録します。")
                        webService.UpdateTotalVersion(LicenceID, recentTotalVer)
                        Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "全体バージョンを端末管理テーブルに登録しました。")
                    End If

                    UTL3PM02Process.Close()
                    UTL3PM02Process.Dispose()
                    UTL3PM02Process = Nothing

                ElseIf EndTypeUTL3PM0102 <> EndTypeEnum.SuccessEnd Then
                    ' Reached when the second form did not end with SuccessEnd. A successful
                    ' second form with an empty UTL3PM02_Args matches neither branch, so ExitCode
                    ' stays 0 and login still starts.
                    System.Environment.ExitCode = RetCodeError
                End If

            Else
                Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "モジュールリスト取得が失敗又はキャンセルされました。")
                'プログラムメンテナンスで失敗した為、異常終了(Abort)終了コード"-1"を返す
                System.Environment.ExitCode = RetCodeError
            End If

        Catch expt As Exception
            ' Any exception from the web service, the forms, file access or process start ends
            ' here: it is logged, shown to the user, and sets -1.
            Logger.AppLog.Error("UTL3PM01", System.Environment.UserName,
                                "プログラムメンテナンスで予期しないエラーが発生しました。【エラーメッセージ】" & expt.Message)

            MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & Environment.NewLine & "[" & expt.Message & "]", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

            'プログラムメンテナンスで失敗した為、異常終了(Abort)終了コード"-1"を返す
            System.Environment.ExitCode = RetCodeError
        End Try

        Logger.AppLog.Info("UTL3PM01", Environment.UserName, "プログラムメンテナンス処理（更新対象判定）を終了します。【RC】" &
                               Environment.ExitCode.ToString)

        ' Only 0 starts the login screen; both -1 and the update code 1 end the program here.
        If System.Environment.ExitCode = RetCodeNormal Then
            'プログラムメンテナンスが成功した為、ログイン画面の起動を行う
            Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "プログラムメンテナンスが成功した為、ログイン画面の起動を行います。")
            'スプラッシュフォームを表示
            SplashForm.Show()
            ' Pending messages are processed so the splash can paint before ExecuteLogin blocks
            ' this thread for up to ten seconds.
            Application.DoEvents()

            ' A failed launch switches the code to -1, but the splash is still held and closed
            ' below.
            If (ExecuteLogin() = False) Then
                'プログラムメンテナンスで失敗した為、異常終了(Abort)終了コード"-1"を返す
                System.Environment.ExitCode = RetCodeError
            End If

            ' During the 3-second Sleep that follows, no messages are processed, so the splash
            ' stays visible without repainting.
            Application.DoEvents()

            '3秒待機（※）
            System.Threading.Thread.Sleep(3000)

            'スプラッシュフォームを終了
            SplashForm.Close()

        Else
            'プログラムメンテナンスが失敗した為、ログイン画面の起動は行わない
            Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "プログラムメンテナンスが失敗した為、ログイン画面の起動は行いません。システムを終了します。")
        End If

    End Sub

    ''' <summary>
    ''' ログイン画面の起動
    ''' </summary>
    ''' <returns>起動結果</returns>
    Private Function ExecuteLogin() As Boolean

        ' Remains False unless both Start and WaitForInputIdle return without throwing.
        Dim result As Boolean = False

        Try
            'ログイン画面プロセスのフルパス
            Dim uidLoginProcessPathData As String = String.Empty

            uidLoginProcessPathData = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) &
                                        "\" & My.Settings.UTL3PM01_Login_Process

            'プロセス起動情報
            Using myProcess As New Process

                With myProcess.StartInfo
                    .FileName = uidLoginProcessPathData
                    .Arguments = Nothing
                    ' With UseShellExecute False, the path is started directly as an executable,
                    ' not through shell file associations.
                    .UseShellExecute = False
                    .CreateNoWindow = False
                End With

                Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, "ログイン画面起動開始")

                myProcess.Start()
                ' Waits up to 10000 ms for the new process to become idle. A timeout returns
                ' False, which is not checked. A process without a graphical interface makes this
                ' throw InvalidOperationException, which goes to the Catch.
                myProcess.WaitForInputIdle(10000)

            End Using

            ' Disposing the Process object at End Using does not stop the login program, which
            ' keeps running.
            result = True

        Catch ex As Exception
            Logger.AppLog.Error("UTL3PM01", System.Environment.UserName, "ログイン画面起動エラー：" & ex.Message)
            MessageBox.Show("ログイン画面の起動に失敗しました。" & Environment.NewLine & "[" & ex.Message & "]", "システムエラー",
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            result = False

        Finally
            Logger.AppLog.Info("UTL3PM01", System.Environment.UserName, System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        Return result

    End Function

End Module
