Imports UTL2LO03.Logger
Imports System.Xml
Imports System.IO
Imports Ionic.Zip
Imports System.Security.Principal

Public Class UTL3PM0201

#Region "変数定義"

#Region "画面系定数"

    ''' <summary>
    ''' Title used for every message box this form shows, so all dialogs from the maintenance run
    ''' look the same.
    ''' </summary>
    Private Const DialogTitle As String = "CASH RADAR PBシステム プログラムメンテナンス"

#End Region

#Region "エラーフラグ及び終了ステータス変数"

    ''' <summary>
    ''' Set only by DoWork's failure paths, each of which also sets e.Cancel; RunWorkerCompleted
    ''' uses it to tell a failed run from a user cancel, since both arrive as e.Cancelled.
    ''' </summary>
    Private _ErrorFlag As Boolean = False   '処理が異常終了したユーザパーツでTrue

    '処理エラー終了時のメッセージ
    Private _ErrorMsg As String

    'バックグラウンド処理中に画面が閉じられたらTrue
    Private _IsFormClosed As Boolean = False

    'キャンセル終了フラグ
    Private _IsCancelEnd As Boolean = False

#End Region

#Region "内部処理終了フラグ種類"

    ''' <summary>
    ''' Written by the worker thread and read on the UI thread, so every access goes through
    ''' _LockComplete; it turns True only as the last step of a fully successful DoWork.
    ''' </summary>
    Private _IsComplete As Boolean = False
    Private Property IsComplete() As Boolean
        Get
            Return _IsComplete
        End Get
        Set(ByVal value As Boolean)
            _IsComplete = value
        End Set
    End Property

#End Region

#Region "どこかのボタンや操作によりキャンセル要求が来たか"

    ''' <summary>
    ''' Guards against repeated cancel requests: the first click or Escape press sets it, later ones
    ''' are ignored until DoWork clears it after honouring the cancel.
    ''' </summary>
    Private _IsButtonClicked As Boolean = False
    Private Property IsButtonClicked() As Boolean
        Get
            Return _IsButtonClicked
        End Get
        Set(ByVal value As Boolean)
            _IsButtonClicked = value
        End Set
    End Property

#End Region

#End Region

#Region "排他制御用オブジェクト種類"

    ''' <summary>
    ''' _LockComplete serialises IsComplete and the end-state decisions between the worker and the
    ''' UI thread; _LockButtonClick does the same for IsButtonClicked.
    ''' </summary>
    Private _LockComplete As New Object
    Private _LockButtonClick As New Object

#End Region

#Region "画面ロード時の初期化処理 ※フォームデザイナより自動コールされる"

    ''' <summary>
    ''' Only prepares the look of the form (colour pattern, ESC image, caption and a message built
    ''' from the product name in config); the actual work starts in Shown.
    ''' </summary>
    Private Sub UTL3PM0201_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '初期設定色に変更
        SetDisplayColor()

        'ボタン制御
        SuperForm.SetImage(tsbESC, "ESC")

        Me.Text = "プログラムメンテナンス"

        '更新中コメント (文言次回仕様確定時に変更)
        lblComment.Text = ConfigReader.getConfigStr("Shouhinmei") & "を最新版に更新しています。しばらくお待ちください。"

        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back

        Me.tsBottom.ShowItemToolTips = False

    End Sub

#End Region

#Region "画面表示完了時の処理"

    '画面オープン直後に呼び出される
    Private Sub UTL3PM0201_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' The worker is started only once the form is visible, so progress updates have a
        ' displayed form to draw on; if the start itself throws, the error is logged and shown but
        ' the form stays open.
        Try
            'バックグラウンドスレッド起動
            BackgroundWorker1.RunWorkerAsync()

        Catch ex As Exception
            AppLog.Error(Me.GetType.Namespace, Environment.UserName, "画面表示時に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            MessageBox.Show("画面表示時に予期しないエラーが発生しました。" & vbCrLf & _
                            "再度システムを起動してください。" & vbCrLf & "【エラーメッセージ】" & ex.Message, _
                                DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#Region "画面終了処理"

    ''' <summary>
    ''' Also runs when RunWorkerCompleted calls Me.Close; by then the worker is no longer busy, so
    ''' only the second check can apply, and it leaves SuccessEnd and CancelEnd intact.
    ''' </summary>
    Private Sub UTL3PM0201_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        'バックグラウンド処理がまだビジー状態で完了していない状態はあり得ないと
        '思うが、仮にあったとしてもここでフラグ制御するため強制終了させてよい

        SyncLock _LockComplete

            If BackgroundWorker1.IsBusy Then
                ' Tells RunWorkerCompleted to skip its messages and its own Close call, because
                ' the form is already going away.
                _IsFormClosed = True
                BackgroundWorker1.CancelAsync()
                ProgressBar1.Value = 0
                EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
                AppLog.Warn(Me.GetType.Namespace, Environment.UserName, "バックグラウンド処理はビジーです。[IsBusy=" & BackgroundWorker1.IsBusy.ToString & "]")
            End If

            ' Any close before success that is not a user cancel ends as AbortEnd, e.g. the user
            ' closing the window mid-download.
            If Not IsComplete AndAlso Not _IsCancelEnd Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
                AppLog.Warn(Me.GetType.Namespace, Environment.UserName, "バックグラウンド処理が完了する前に画面が終了しました。[IsComplete=" & IsComplete.ToString & "]")
            End If

        End SyncLock

    End Sub

#End Region

#Region "バックグラウンド処理 (※処理中に画面コントロールへのアクセスは不可なので注意)"

#Region "重い処理"

    ''' <summary>
    ''' 重い処理本体。アプリケーションCOMには一切触れない。完了時に出来るだけ早くCOMの処理へ渡す必要がある
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Entries and sizes come from the check file; the sizes drive the percentage, not bytes
        ' actually received.
        Dim moduleArrayList As New ArrayList        'ダウンロードファイル情報を格納する配列
        Dim moduleTotalSize As Integer              'ダウンロード対象のモジュール総容量
        Dim downloadFileSize As Integer = 0         'ダウンロード完了済のモジュール容量
        Dim downloadPercent As Integer              'ダウンロード完了済の容量割合

        Try

            '内部処理終了フラグ初期化
            SyncLock _LockComplete
                ' Reset under the lock so a previous run's True cannot be seen by Closing while
                ' this run is still working.
                IsComplete = False
            End SyncLock

            AppLog.Info(Me.GetType.Namespace, Environment.UserName, "プログラムメンテナンス処理を開始します。")

            'チェックファイル存在確認
            If Not My.Computer.FileSystem.FileExists(TempFilePath) Then
                ' A missing check file ends the run as an error, not a cancel: _ErrorFlag with
                ' e.Cancel leads RunWorkerCompleted to its error branch.
                AppLog.Error(Me.GetType.Namespace, Environment.UserName, "[ " & TempFilePath & " ]が見つかりません。")
                _ErrorMsg = "モジュール更新判定結果ファイルが見つかりません。"
                _ErrorFlag = True
                e.Cancel = True
                Exit Sub
            End If

            'チェックファイル解析
            moduleArrayList = CommandLineAnalize(TempFilePath)

            'ダウンロード対象ファイルサイズ合計取得
            moduleTotalSize = CalcModuleTotalSize(moduleArrayList)

            '初期値設定
            BackgroundWorker1.ReportProgress(0, makeLavelFilePerFile(0, moduleTotalSize))

            'モジュールのダウンロード及び解凍処理開始
            AppLog.Info(Me.GetType.Namespace, Environment.UserName, "モジュールのダウンロード及び展開を開始します。")
            ' One service instance is reused for every module download and for the final version
            ' lookup.
            Dim WebService As New ModuleDownloadService

            ' Modules are handled strictly one at a time in check-file order; a failure on any of
            ' them stops the whole run, leaving earlier modules already extracted.
            For Each moduleList As ModuleList In moduleArrayList

                Try
                    AppLog.Info(Me.GetType.Namespace, Environment.UserName, "【対象ファイル】" & moduleList.FileId & " の更新を開始します。")

                    'ダウンロードバッファ
                    Dim zipfilesBuff As Byte()

                    ''ダウンロード
                    AppLog.Debug(Me.GetType.Namespace, Environment.UserName, ".....ダウンロード開始")
                    ' The whole archive is held in memory as a byte array and read from a
                    ' MemoryStream, so no temporary zip file is written.
                    zipfilesBuff = WebService.GetModule(moduleList.FileId)
                    AppLog.Debug(Me.GetType.Namespace, Environment.UserName, ".....ダウンロード完了")

                    '解凍先ディレクトリが存在しない場合
                    If Not My.Computer.FileSystem.DirectoryExists(moduleList.LocalPath) Then
                        My.Computer.FileSystem.CreateDirectory(moduleList.LocalPath)
                        AppLog.Info(Me.GetType.Namespace, Environment.UserName, ".....展開先ディレクトリを作成しました：" & moduleList.LocalPath)
                    End If

                    ''解凍
                    AppLog.Debug(Me.GetType.Namespace, Environment.UserName, ".....ZIPファイル展開開始")
                    ' The ZipFile is disposed at the end of each module, before the next download
                    ' starts.
                    Using zipFiles As ZipFile = ZipFile.Read(New MemoryStream(zipfilesBuff))

                        '解凍ファイル単位でループ
                        For Each zipEntry As ZipEntry In zipFiles

                            '展開先ディレクトリ外を指すエントリは展開しない
                            If Not IsInsideDirectory(moduleList.LocalPath, zipEntry.FileName) Then
                                ' Every entry is checked before it is extracted, so an entry such
                                ' as "..\x.dll" stops the module with an error instead of writing
                                ' outside LocalPath.
                                Throw New Exception("ZIPファイルに展開先ディレクトリ外のパスが含まれています。：" & zipEntry.FileName)
                            End If

                            'リトライフラグ
                            Dim retryFlag As Boolean = False

                            ' Each entry gets up to three attempts 500 ms apart; retryFlag records
                            ' whether any attempt succeeded.
                            For i As Integer = 1 To 3  'リトライ回数は3回まで

                                Try
                                    AppLog.Info(Me.GetType.Namespace, Environment.UserName, ".....ZIPファイル展開開始：" & i.ToString & "回目")
                                    ' Existing files are overwritten without prompting, which is
                                    ' how an installed module gets replaced by the new one.
                                    zipEntry.Extract(moduleList.LocalPath, ExtractExistingFileAction.OverwriteSilently)
                                    AppLog.Info(Me.GetType.Namespace, Environment.UserName, ".....ZIPファイル展開に成功")
                                    retryFlag = True
                                    Exit For

                                Catch ex As Exception
                                    'ファイルや処理によってはリトライ可能なエラーなので警告レベルにしておく
                                    AppLog.Warn(Me.GetType.Namespace, Environment.UserName, "......ZIPファイル展開に失敗しました。リトライします。" & ex.Message)
                                    Const ExRetryIntervalTime As Integer = 500
                                    System.Threading.Thread.Sleep(ExRetryIntervalTime)
                                    Application.DoEvents()
                                End Try

                            Next i

                            ' All three attempts failed, so the module is abandoned; the Catch
                            ' below adds the file ID to the message.
                            If Not retryFlag Then Throw New Exception("ZIPファイルの展開に失敗しました。")

                        Next zipEntry

                    End Using
                    AppLog.Debug(Me.GetType.Namespace, Environment.UserName, ".....ZIPファイル展開完了")

                Catch ex As Exception
                    AppLog.Error(Me.GetType.Namespace, Environment.UserName, "モジュールのダウンロード及び展開中に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
                    ' The file ID is appended so the error shown and logged later identifies which
                    ' module stopped the run.
                    _ErrorMsg = ex.Message & " Target File ID :" & moduleList.FileId
                    _ErrorFlag = True
                    e.Cancel = True
                    Exit Sub
                End Try

                'ダウンロード済容量増加
                downloadFileSize += moduleList.FileSize
                ' Percent is cumulative by declared size, e.g. sizes 1000, 2000 of total 3000:
                ' after the first module 1000/3000*100 = 33.3, and CInt gives 33.
                downloadPercent = CInt((downloadFileSize / moduleTotalSize) * 100)

                ' ReportProgress marshals to the UI thread, where ProgressChanged updates the bar
                ' and labels; the worker itself must not touch controls.
                BackgroundWorker1.ReportProgress(downloadPercent, makeLavelFilePerFile(downloadFileSize, moduleTotalSize))

                ''ダウンロード中キャンセル要求の確認
                If BackgroundWorker1.CancellationPending Then     'ユーザーがキャンセル要求を送った
                    ' Cancellation is only checked between modules, so a cancel waits for the
                    ' current module to finish, and a cancel arriving after the last module is not
                    ' seen and the run completes normally.
                    e.Cancel = True
                    AppLog.Info(Me.GetType.Namespace, Environment.UserName, ".....メインスレッドからキャンセルが通知された為、モジュールのダウンロード及び展開を中止します。")

                    'ボタンのチェック解除(ロック解除)
                    SyncLock _LockButtonClick
                        ' Clearing the flag lets a later click issue a cancel again.
                        IsButtonClicked = False
                    End SyncLock

                    '中断
                    Exit Sub
                End If

                AppLog.Info(Me.GetType.Namespace, Environment.UserName, "....." & moduleList.FileId & "を更新しました。")
            Next

            '-----システムバージョンの更新を実施-----

            Dim _version As String = String.Empty
            Dim AllVersionFilePath As String = String.Empty
            Dim xmlDoc As XmlDocument = Nothing

            AppLog.Info(Me.GetType.Namespace, Environment.UserName, "システムバージョン値の更新を開始します。")
            '	書き込み対象バージョンファイルの選択（現場用、内部用）
            AllVersionFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            ' The two settings are joined to the common application data folder by plain
            ' concatenation, so any separators have to be part of the setting values.
            AllVersionFilePath &= My.Settings.AllVersionFileDir
            AllVersionFilePath &= My.Settings.AllVersionFile

            '最新システムバージョン値　取得
            _version = WebService.GetTotalVersion()

            ' An empty version only logs a warning; the run still counts as successful and the
            ' version file is left unchanged.
            If _version.Length = 0 Then
                '	最新システムバージョン値　取得失敗：メソッドはExceptionを発出する為、ここへはまず来ないがプログラム基本構造上あり得るケースとして記載
                AppLog.Warn(Me.GetType.Namespace, Environment.UserName, "Webサービスから最新システムバージョン取得に失敗しました。警告として処理は続行します。")
            Else
                ' If the version file does not exist, nothing is created; only an existing file is
                ' updated.
                If File.Exists(AllVersionFilePath) Then
                    ' ファイルが存在する場合	：XMLファイルから更新
                    Using AllVersionStreamReader = New System.IO.StreamReader(AllVersionFilePath)

                        'xmlファイルオープン
                        xmlDoc = New XmlDocument
                        xmlDoc.Load(AllVersionStreamReader)
                        ' Load reads the whole document, and closing the reader releases the file
                        ' so Save below can write to the same path.
                        AllVersionStreamReader.Close()

                        'キーがall_versionのXmlNodeを取得
                        For Each _childlist As XmlNode In xmlDoc.GetElementsByTagName(My.Settings.AllVersionXmlNodeName)
                            ' Only an "add" element whose key attribute is "all_version" is
                            ' changed, and only the first such match.
                            If _childlist.Name = "add" Then
                                If _childlist.Attributes.GetNamedItem("key").Value = "all_version" Then
                                    _childlist.Attributes.GetNamedItem("value").Value = _version
                                    AppLog.Info(Me.GetType.Namespace, Environment.UserName, "システムバージョンを " & _version & " へ更新しました。")
                                    Exit For
                                End If
                            End If
                        Next
                        'ファイル保存
                        xmlDoc.Save(AllVersionFilePath)
                    End Using
                End If

            End If
            ' Nothing reads xmlDoc after this point.
            If Not xmlDoc Is Nothing Then xmlDoc = Nothing
            AppLog.Info(Me.GetType.Namespace, Environment.UserName, "システムバージョン値の更新を終了しました。")


            ' Forces the bar to 100% and the label to total/total, since the last per-module
            ' report may round below 100.
            BackgroundWorker1.ReportProgress(100, makeLavelFilePerFile(moduleTotalSize, moduleTotalSize))

            '正常に完了した場合はモジュール関連の一時フォルダを消さない。次の起動時に存在内容をチェック結果ファイルにコピーして
            '比較する為。

            AppLog.Info(Me.GetType.Namespace, Environment.UserName, "モジュールのダウンロード及び展開が終了しました。")

            'COM層を呼ぶ場合は一度COM層へ制御を渡した場合、当ユーザーパーツはCOMにより強制終了させられる。この為、COM既設の
            'メッセージボックスを表示するなら、このフラグをセットしておかないと万一不具合が発生してもメッセージボックスにより処理を
            '完了できなくとも強制終了する為、完了状態で画面が閉じられてしまう。
            'この為正常完了時は処理最終盤でフラグをセットしておく。勿論完了状態認識を更新後に完了メッセージボックスを表示するようにする。

            SyncLock _LockComplete
                ' Setting this last means any exception before it leaves IsComplete False, so
                ' Closing and RunWorkerCompleted treat the run as not finished.
                IsComplete = True
            End SyncLock

        Catch ex As Exception
            ' Errors outside the per-module Catch (check-file parsing, version update) end here as
            ' an error run.
            AppLog.Error(Me.GetType.Namespace, Environment.UserName, "プログラムメンテナンスで予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            _ErrorMsg = ex.Message
            _ErrorFlag = True
            e.Cancel = True

            'プログラムメンテナンスにて実行されるモジュールのダウンロード及び展開処理によるエラーは既存のユーザーパーツの呼び出し及び複数回実行されるファイル数だけループ処理する為、
            'エラー箇所の判別及び調査のため、調整が済むまではなるべくエラー発生毎にAppLogを出力する
        End Try

    End Sub

#End Region

#Region "重い処理終了後"

    '正常終了及びキャンセル終了後、繁にもエラー発生による閉じる は全て画面は閉じることに変わりはない
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' The form is already closing, so no message is shown and Close is not called a second
        ' time.
        If _IsFormClosed Then Exit Sub

        SyncLock _LockComplete
            ' Reached when DoWork ended neither successfully nor through any of its cancel paths.
            If Not IsComplete AndAlso Not e.Cancelled Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
                AppLog.Error(Me.GetType.Namespace, Environment.UserName, "処理が中断されました。")
                MessageBox.Show("処理が中断されました。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                GoTo RETURNPOINT
            End If

            ' User cancel: CancelEnd is recorded and _IsCancelEnd is set so the Close below does
            ' not turn it into AbortEnd in Closing.
            If e.Cancelled AndAlso Not _ErrorFlag Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0201 = EndTypeEnum.CancelEnd
                _IsCancelEnd = True
                AppLog.Info(Me.GetType.Namespace, Environment.UserName, "処理をキャンセルしました。")
                MessageBox.Show("処理をキャンセルしました。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                GoTo RETURNPOINT
            End If

            ' Error run; leaving the SyncLock by GoTo still releases the lock, since SyncLock
            ' always exits its monitor.
            If e.Cancelled AndAlso _ErrorFlag Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0201 = EndTypeEnum.AbortEnd
                '取得しておいたエラーメッセージとユーザーパーツの間違いによる終了とをメッセージボックスで分けて表示する
                AppLog.Error(Me.GetType.Namespace, Environment.UserName, "処理がエラー終了しました。[" & _ErrorMsg & "]")
                ' The error text itself is only logged; the user sees a restart message when
                ' running as administrator, otherwise a message asking for administrator rights.
                If IsAdministrators() Then
                    MessageBox.Show("プログラムメンテナンスでエラーが発生した為、終了します。" & vbCrLf & _
                                    "再度システムを起動してください。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("プログラムメンテナンスは管理者権限が必要です。" & vbCrLf & _
                                    "管理者権限を持つユーザーで再度実行してください。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

                GoTo RETURNPOINT
            End If

            ' Only reached when IsComplete is True and the run was not cancelled.
            EndTypeUTL3PM0201 = EndTypeEnum.SuccessEnd
            AppLog.Info(Me.GetType.Namespace, Environment.UserName, "処理が正常終了しました。")

        End SyncLock

RETURNPOINT:

        ' Every outcome closes the form; the caller reads EndTypeUTL3PM0201 to learn how the run
        ' ended.
        Me.Close()

    End Sub

#End Region

#Region "現在のダウンロード容量及び進捗状況"

    ''' <summary>
    ''' Runs on the UI thread; UserState carries the "done KB / total KB" text built by
    ''' makeLavelFilePerFile.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
        LabelPercent.Text = String.Format("{0}%", e.ProgressPercentage)
        If e.UserState IsNot Nothing Then
            LabelFilePerFile.Text = e.UserState.ToString
        End If
    End Sub

#End Region

#End Region

#Region "全ボタン処理"

#Region "中止ボタン"

    ''' <summary>
    ''' The cancel is only requested here; DoWork notices it after the current module, and
    ''' RunWorkerCompleted shows the result.
    ''' </summary>
    Private Sub tsbESC_Click(sender As Object, e As EventArgs) Handles tsbESC.Click

        AppLog.Info(Me.GetType.Namespace, Environment.UserName, "キャンセルボタンがクリックされました。")

        SyncLock _LockButtonClick
            ' Repeated clicks or Escape presses are ignored while a cancel is already pending.
            If IsButtonClicked Then Exit Sub
            IsButtonClicked = True
        End SyncLock

        BackgroundWorker1.CancelAsync()

    End Sub

#End Region

#Region "f終了処理"
    Private Sub UTL3PM0201_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                ' Escape reuses the button's click path, so it shares the same duplicate-cancel
                ' guard.
                tsbESC.PerformClick()
        End Select
    End Sub
#End Region

#End Region

#Region "コマンドライン解析"

    ''' <summary>
    ''' The check file is one line of entries separated by ",", each "path|file ID|size"; any entry
    ''' with fewer than three fields throws, and DoWork's outer Catch turns that into an error run.
    ''' </summary>
    Private Function CommandLineAnalize(tempFilePath As String) As ArrayList

        ''モジュール更新チェック結果ファイル解析
        Dim returnArrayList As New ArrayList
        Dim strTmp As String = My.Computer.FileSystem.ReadAllText(tempFilePath)
        Dim strSplit As Char() = {","c}

        For Each moduleListString As String In strTmp.Split(strSplit)

            Dim ModuleInfo As New ModuleList
            Dim singleFileInfo As Char() = {"|"c}
            Dim strSingleAry() As String = moduleListString.Split(singleFileInfo)

            '結果ファイル内には以下の形式で表記されている
            'ファイルパス|ファイルID|サイズ

            ModuleInfo.LocalPath = strSingleAry(0)    'ファイルパス
            ModuleInfo.FileId = strSingleAry(1)       'ファイルID
            ' Size is in bytes and must parse as Int32; a non-numeric size throws in the same way.
            ModuleInfo.FileSize = Convert.ToInt32(strSingleAry(2)) 'サイズ

            returnArrayList.Add(ModuleInfo)

        Next

        Return (returnArrayList)

    End Function

#End Region

#Region "パーツ合計サイズ計算"
    ''' <summary>
    ''' Sums the declared sizes in Integer, e.g. 1000 + 2000 = 3000; this is the denominator for
    ''' every percentage DoWork reports.
    ''' </summary>
    Private Function CalcModuleTotalSize(ByRef moduleArrayList As ArrayList) As Integer

        Dim moduleTotalSize As Integer

        For Each moduleInfo As ModuleList In moduleArrayList
            moduleTotalSize += moduleInfo.FileSize
        Next

        Return (moduleTotalSize)

    End Function

#End Region

#Region "現在ダウンロードしているファイル容量、パーセント値の文字列化　（表示用）"

    Private Function makeLavelFilePerFile(downloadFileSize As Integer, moduleTotalSize As Integer) As String
        ' Bytes become rounded KB with thousands separators, e.g. 1,048,576 bytes gives "1,024KB";
        ' Math.Round rounds halves to even, so 1536 bytes (1.5) shows 2KB and 2560 bytes (2.5)
        ' also shows 2KB.
        Return String.Format( _
            "{0:#,0}KB / {1:#,0}KB", Math.Round(downloadFileSize / 1024), Math.Round(moduleTotalSize / 1024))
    End Function

    'ZIPエントリの展開先が展開先ディレクトリ配下に収まるか判定
    Private Shared Function IsInsideDirectory(baseDir As String, entryName As String) As Boolean
        ' The trailing separator stops a sibling folder from passing, e.g. base "C:\app" becomes
        ' "C:\app\", so "C:\app2\x.dll" does not match.
        Dim basePath As String = Path.GetFullPath(baseDir)
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath &= Path.DirectorySeparatorChar
        End If
        ' GetFullPath resolves ".." first, e.g. base "C:\app\" with entry "..\x.dll" gives
        ' "C:\x.dll", which fails the prefix test; the comparison ignores case, as Windows paths
        ' do.
        Dim targetPath As String = Path.GetFullPath(Path.Combine(basePath, entryName))
        Return targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function


#End Region

#Region "管理者権限を持っているか確認"
    Private Function IsAdministrators() As Boolean

        Dim principal As WindowsPrincipal
        Dim identify As WindowsIdentity

        identify = WindowsIdentity.GetCurrent()
        principal = New WindowsPrincipal(identify)

        ' Uses the current process token, so under UAC a non-elevated process of an administrator
        ' account reports False.
        Dim result As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)

        If result Then
            Return True
        Else
            Return False
        End If

    End Function
#End Region

#Region "背景を水色にする"

    ''' <summary>
    ''' Reads the saved colour pattern through ConfigWriter, which is set up from the config keys
    ''' below, and applies it via DisplayColor.
    ''' </summary>
    Private Shared Sub SetDisplayColor()

        Dim colorPattern As String = String.Empty
        ' No user is logged in during maintenance, so this fixed name is the key used both to read
        ' and to apply the pattern.
        Dim userName As String = "未ログイン"

        'UTL_DisplayColor.xmlのパスを取得する。
        ConfigWriter.Initialize( _
            ConfigReader.getConfigStr("LocalConfig"), _
            ConfigReader.getConfigStr("UTL_DisplayColor.xml"), _
            ConfigReader.getConfigStr("CONF_ROOT"), _
            ConfigReader.getConfigStr("DisplayColor"), _
            ConfigReader.getConfigStr("ColorPattern") _
        )

        'UTL_DisplayColor.xmlから現在設定している色パターン（水色とか）を取得する。
        colorPattern = ConfigWriter.Read(userName)

        DisplayColor.SetDisplayColor(userName, colorPattern)
    End Sub

#End Region

End Class
