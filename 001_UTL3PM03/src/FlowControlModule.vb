' Runs the program-maintenance update as a command-line entry point. Main splits the arguments
' into a licence ID and a module-list file path, configures the logger with that ID, checks the
' licence through the web-service wrapper, and then runs the update form's message loop. The
' result is held in the shared EndTypeUTL3PM0301 value, which starts as AbortEnd. That value is
' read after the form closes to choose the log message, and it is copied to the process exit code
' on every path. Only a SuccessEnd result leads ExecuteProgramMaintenance to start a separate
' program-maintenance executable, which is passed the licence ID.
Imports System.IO
Imports System.Reflection
Imports UTL2LO03
Module FlowControlModule
#Region "フィールド定義"

    ''' <summary>
    ''' 終了区分定義変数：外部参照用
    ''' </summary>
    Private _EndTypeUTL3PM0301 As EndType = EndType.AbortEnd
    ''' <summary>
    ''' 一時ファイルパス
    ''' </summary>
    Private _TempFilePath As String = String.Empty
    ''' <summary>
    ''' Licence ID taken from the first command-line word; it tags the log configuration, is checked
    ''' by ChkLicenceId and becomes the whole argument string of the launched executable.
    ''' </summary>
    Private _PcLicenceId As String = String.Empty


#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' 終了区分プロパティ
    ''' </summary>
    Friend Property EndTypeUTL3PM0301() As EndType
        Get
            Return _EndTypeUTL3PM0301
        End Get
        Set(ByVal value As EndType)
            _EndTypeUTL3PM0301 = value
        End Set
    End Property

    ''' <summary>
    ''' PcライセンスID取得 or 書き込み
    ''' </summary>
    Private Property PcLicenceId() As String
        Get
            Return _PcLicenceId
        End Get
        Set(ByVal value As String)
            _PcLicenceId = value
        End Set
    End Property

    ''' <summary>
    ''' 一時ファイル名プロパティ
    ''' </summary>
    Friend Property TempFilePath() As String
        Get
            Return _TempFilePath
        End Get
        Set(ByVal value As String)
            _TempFilePath = value
        End Set
    End Property
#End Region

#Region "プログラムメンテナンスモジュール更新処理"
    ''' <summary>
    ''' プログラムメンテナンスモジュール更新処理のエントリポイント
    ''' </summary>
    <STAThread()>
    Public Sub Main()

        '''''''''''''''''
        '' 変数宣言
        '''''''''''''''''
        Dim mds As ModuleDownloadService = Nothing   'モジュールダウンロードサービス
        Dim Arguments As String = String.Empty

        '''''''''''''''''
        '' メイン処理
        '''''''''''''''''
        Try
            EndTypeUTL3PM0301 = EndType.AbortEnd

            ' Joining with single spaces rebuilds one string, so the path keeps any spaces it had:
            ' arguments "L1", "C:\a" and "b.txt" give "L1 C:\a b.txt", and everything after the
            ' first space, "C:\a b.txt", becomes the path.
            Arguments = String.Join(Space(1), My.Application.CommandLineArgs.ToArray())

            If Arguments.Length = 0 Then
                MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & vbCrLf & "[コマンドライン引数が不正です。]", "プログラムメンテナンス更新", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EndTypeUTL3PM0301 = EndType.AbortEnd
                Exit Try
            End If

            ' With no space at all, IndexOf returns -1 and Substring(0, -1) throws, which the
            ' Catch below turns into AbortEnd with an error box. The backing fields are written
            ' directly here and read back later through the properties, which share the same
            ' storage.
            _PcLicenceId = Arguments.Substring(0, Arguments.IndexOf(" "))
            _TempFilePath = Arguments.Substring(Arguments.IndexOf(" ") + 1)

            ' One part can still be empty, for example arguments "L1" and an empty string join to
            ' "L1 ", which gives an empty path.
            If String.IsNullOrEmpty(_PcLicenceId) OrElse String.IsNullOrEmpty(_TempFilePath) Then
                MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & vbCrLf & "[コマンドライン引数が不正です。]", "プログラムメンテナンス更新", MessageBoxButtons.OK, MessageBoxIcon.Error)
                EndTypeUTL3PM0301 = EndType.AbortEnd
                Exit Try
            End If

            ' ログ設定
            Dim configrations As IDictionary = New Hashtable
            ' No Log helper is called before this point, so the argument checks above report only
            ' by message box.
            configrations("DRANOLIX_Logfile_SavePath") = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
            configrations("DRANOLIX_LICENSE_ID") = _PcLicenceId
            Logger.Configure(configrations)

            Dim ci As New ChkLicenceId
            mds = New ModuleDownloadService
            ' A False result ends the run as AbortEnd before the form is shown; in Main the
            ' service instance is used only for this check.
            If ci.CheckLicenceId(mds, PcLicenceId) = False Then
                LogError("ハッシュIDの取得に失敗しました。")
                EndTypeUTL3PM0301 = EndType.AbortEnd
                Exit Try
            End If

            'ログ：処理の起動
            LogInfo("プログラムメンテナンス処理（モジュールダウンロード及び更新）が起動されました。")

            'ログ：モジュール一覧ファイルパス
            LogDebug("【対象ファイルリスト】" & TempFilePath)

            'ログ：モジュールダウンロード開始
            LogInfo("プログラムメンテナンスモジュールダウンロード開始")

            '更新処理開始
            Application.Run(UTL3PM0301)

            'ログ：モジュールダウンロード終了
            LogInfo("プログラムメンテナンスモジュールダウンロード終了")

            '一時ファイルの削除設定を確認
            If My.Settings.UTL3PM03_Is_DeleteTempFileList Then
                '一時ファイルを削除
                LogDebug("一時ファイルを削除します。")
                ' Runs after the form's message loop returns, whatever the result; if the file is
                ' already gone DeleteFile throws and the Catch turns the run into AbortEnd.
                My.Computer.FileSystem.DeleteFile(TempFilePath, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
            End If

            ' Main itself writes only AbortEnd before the form runs, so any other value here comes
            ' from a write through the Friend property during the message loop.
            Select Case EndTypeUTL3PM0301
                ' ContinueEnd is logged as success, but only SuccessEnd goes on to start program
                ' maintenance below.
                Case EndType.SuccessEnd, EndType.ContinueEnd
                    ' ログ：モジュールの更新処理に成功した場合
                    LogInfo("プログラムメンテナンスモジュール更新が成功しました。")
                Case EndType.CancelEnd
                    ' ログ：モジュールの更新処理がキャンセルされた場合
                    LogInfo("プログラムメンテナンスモジュール更新がキャンセルされました。")

                Case EndType.AbortEnd
                    ' ログ：モジュールの更新処理に失敗した場合
                    LogError("プログラムメンテナンスモジュール更新に失敗しました。")
                Case EndType.SystemUpdateEnd
                    ' ログ：未使用の結果コードが返された場合
                    LogError("プログラムメンテナンスモジュール更新で未使用の結果コードが返されました。")
                ' ログ：未定義の結果コードが返された場合
                Case Else
                    LogError("プログラムメンテナンスモジュール更新で未定義の結果コードが返されました。")
            End Select

            '''''''''''''''''
            '' プログラムメンテナンス起動
            '''''''''''''''''
            If EndTypeUTL3PM0301 = EndType.SuccessEnd Then
                ' ログ：モジュールの更新が成功した為、プログラムメンテナンスを開始する事をログに記録する
                LogInfo("プログラムメンテナンスモジュールの更新が成功した為、プログラムメンテナンスの起動を行います。")
                LogInfo("プログラムメンテナンスを起動します。")

                'プログラムメンテナンスモジュール起動
                If ExecuteProgramMaintenance() = False Then
                    ' ログ：プログラムメンテナンスの起動に失敗した場合
                    LogError("プログラムメンテナンスの起動に失敗しました。")
                    ' A launch failure turns an otherwise successful run into exit code 2.
                    EndTypeUTL3PM0301 = EndType.AbortEnd
                    Exit Try
                End If

                ' ログ：プログラムメンテナンスの起動処理に成功した場合
                LogInfo("プログラムメンテナンス起動成功")
            Else
                'モジュールの更新に失敗した場合は、プログラムメンテナンスは起動しない
                ' ログ：モジュールの更新が失敗した為、プログラムメンテナンスは起動しない事をログに記録する
                LogInfo("プログラムメンテナンスモジュールの更新が失敗した為、プログラムメンテナンスの起動は行いません。システムを終了します。")
            End If

            ' ログ：プログラムメンテナンスモジュール更新終了
            LogInfo("プログラムメンテナンスモジュール更新終了")

        Catch ex As Exception
            EndTypeUTL3PM0301 = EndType.AbortEnd
            LogError("プログラムメンテナンスモジュール更新で予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            MessageBox.Show("プログラムメンテナンスでエラーが発生しました。" & vbCrLf & "[" & ex.Message & "]", "プログラムメンテナンス更新", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Try
        Finally
            ' Runs on every path, including Exit Try and the Catch; the exit code is the enum
            ' value, for example CancelEnd gives 1.
            Environment.ExitCode = CInt(EndTypeUTL3PM0301)
        End Try

        ' ログ：プログラムメンテナンスモジュール更新処理を終了する
        LogInfo("プログラムメンテナンスモジュール更新処理を終了します。")
    End Sub

    ''' <summary>
    ''' プログラムメンテナンス起動
    ''' </summary>
    Private Function ExecuteProgramMaintenance() As Boolean

        Dim pmExePath As String = String.Empty
        Dim strArguments As String = String.Empty
        ' Stays False unless Process.Start returns without throwing.
        Dim ret As Boolean = False

        Try
            ' ログ：処理の開始
            LogInfo(MethodBase.GetCurrentMethod().Name & "：開始")

            'プロセスが存在するかチェック
            pmExePath = My.Settings.UTL3PM03_ProgramMaintenance_Process
            If String.IsNullOrEmpty(pmExePath) Then
                ' Caught by this method's own Catch, which shows the error box and returns False.
                Throw New Exception("プログラムメンテナンス更新EXE名取得失敗")
            End If

            ' Resolved next to the running assembly: a directory "D:\App" and a setting "PM.exe"
            ' give "D:\App\PM.exe".
            pmExePath = String.Format("{0}\{1}", Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location), pmExePath)

            '実行ファイルが存在するかどうかの確認
            If File.Exists(pmExePath) = False Then

                LogError("プログラムメンテナンス機能（モジュールリスト取得機能）が見つかりません。【起動対象プロセス情報】" & pmExePath)
                MessageBox.Show("プログラムメンテナンス機能を構成する一部のモジュールが見つかりません。" & vbCrLf & "サポートセンターへ連絡してください。", "プログラムメンテナンス更新", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returning from inside the Try still runs the Finally, so the end log line is
                ' written.
                Return False
            End If

            'PcライセンスID
            strArguments = PcLicenceId
            'デバッグログ
            LogDebug("プロセス：" & pmExePath)
            LogDebug("引数：" & strArguments)

            'ログ：プログラムメンテナンスの起動処理の開始
            LogInfo("プログラムメンテナンス起動開始")

            ' Does not wait for the started process; success means only that it was launched, with
            ' the licence ID as its sole argument.
            Process.Start(pmExePath, strArguments)

            ' プログラムメンテナンスの起動処理に成功した
            ret = True

        Catch ex As Exception
            ' ログ：プログラムメンテナンス起動時エラー
            LogError("プログラムメンテナンス起動時エラー：" & ex.Message)
            MessageBox.Show("プログラムメンテナンスの起動に失敗しました。" & vbCrLf & "[" & ex.Message & "]", "システムエラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ret = False
        Finally
            ' ログ：処理の終了
            LogInfo(MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return ret
    End Function
#End Region

#Region "終了区分定義"
    ''' <summary>
    ''' 終了区分定義
    ''' </summary>
    Friend Enum EndType
        ''' <summary>
        ''' 成功
        ''' </summary>
        SuccessEnd = 0
        ''' <summary>
        ''' キャンセル
        ''' </summary>
        CancelEnd = 1
        ''' <summary>
        ''' 異常終了
        ''' </summary>
        AbortEnd = 2
        ''' <summary>
        ''' Has no description; Main logs it as success but does not launch program maintenance for
        ''' it, and it maps to exit code 3.
        ''' </summary>
        ContinueEnd = 3
        ''' <summary>
        ''' 未使用
        ''' </summary>
        SystemUpdateEnd = 4
    End Enum
#End Region

#Region "ログメッセージ出力処理"
    ''' <summary>
    ''' デバッグメッセージの出力を行います。
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Sub LogDebug(ByVal message As String)

        '' ログの記録
        UTL2LO03.Logger.AppLog.Debug("UTL3PM03", Environment.UserName, message)

    End Sub

    ''' <summary>
    ''' エラーメッセージの出力を行います。
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Sub LogError(ByVal message As String)

        '' ログの記録
        UTL2LO03.Logger.AppLog.Error("UTL3PM03", Environment.UserName, message)

    End Sub

    ''' <summary>
    ''' 情報メッセージの出力を行います。
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Sub LogInfo(ByVal message As String)

        '' ログの記録
        UTL2LO03.Logger.AppLog.Info("UTL3PM03", Environment.UserName, message)

    End Sub

    ''' <summary>
    ''' 警告メッセージの出力を行います。
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Sub LogWarn(ByVal message As String)

        '' ログの記録
        UTL2LO03.Logger.AppLog.Warn("UTL3PM03", Environment.UserName, message)

    End Sub

#End Region

End Module
