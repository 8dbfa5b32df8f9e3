Imports System.IO
Imports Ionic.Zip
Imports UTL2LO03

''' <summary>
''' Progress dialog that, once shown, runs a BackgroundWorker to update modules. The worker reads a
''' module list from FlowControlModule.TempFilePath, downloads each module as a zip and extracts it
''' over its local folder. The outcome is recorded in FlowControlModule.EndTypeUTL3PM0301 and the
''' form then closes itself. The UI thread and the worker share IsComplete under _LockComplete, and
''' share IsButtonClicked under _LockButtonClick.
''' </summary>
Public Class UTL3PM0301
    Inherits System.Windows.Forms.Form

    Friend Const DialogTitle As String = "プログラムメンテナンス更新"

    ''' <summary>
    ''' Set by DoWork whenever it stops because of an error. RunWorkerCompleted needs it because an
    ''' error stop and a user cancel both arrive as e.Cancelled.
    ''' </summary>
    Private _ErrorFlag As Boolean = False
    ''' <summary>
    ''' Holds the exception message, with the file ID appended when a single module failed; it is
    ''' only logged, never shown to the user.
    ''' </summary>
    Private _ErrorMsg As String
    ''' <summary>
    ''' Set only by RunWorkerCompleted on a user cancel, so that Closing does not also log the
    ''' closed-before-completion warning.
    ''' </summary>
    Private _IsCancelEnd As Boolean = False                 'キャンセル終了フラグ
    ''' <summary>
    ''' True only after every listed module was extracted; the worker thread writes it and the UI
    ''' thread reads it, always under _LockComplete.
    ''' </summary>
    Private _IsComplete As Boolean = False
    ''' <summary>
    ''' Guards against issuing CancelAsync more than once; the button sets it and the worker clears
    ''' it when it acts on the cancel.
    ''' </summary>
    Private _IsButtonClicked As Boolean = False             'バグ№573 センター不具合 20151207
    Private _LockComplete As New System.Object
    Private _LockButtonClick As New System.Object           'バグ№573 センター不具合 20151207

#Region " Propertyの定義 "
    Private Property IsComplete() As Boolean
        Get
            Return _IsComplete
        End Get
        Set(value As Boolean)
            _IsComplete = value
        End Set
    End Property

    'バグ№573 センター不具合 20151207 追加（ここから）
    Private Property IsButtonClicked() As Boolean
        Get
            Return _IsButtonClicked
        End Get
        Set(value As Boolean)
            _IsButtonClicked = value
        End Set
    End Property
    'バグ№573 センター不具合 20151207 追加（ここまで）

#End Region

#Region "Formイベント定義"

    Private Sub UTL3PM0301_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'フォームの制御変数の初期化（ここから）
            _IsComplete = False
            ' Defaults to AbortEnd, so any close before the success branch in RunWorkerCompleted
            ' reports an abort.
            FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
            'フォームの制御変数の初期化（ここまで）

            Me.Text = DialogTitle

            'フォームに表示する文字列をここで初期化します。（ここから）
            Me.lblComment.Text = ConfigReader.getConfigStr("Shouhinmei") + "を最新版に更新しています。しばらくお待ちください。"
            'フォームに表示する文字列をここで初期化します。（ここまで）

            '色設定を変えられるようにする為、色設定を行います。
            Call SetDisplayColor()
            SuperForm.SetImage(tsbESC, "ESC")
            Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back
            'ツールチップを表示しないように設定
            Me.tsBottom.ShowItemToolTips = False

        Catch ex As Exception
            'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= AbortEnd）
            FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
            LogError("画面起動時に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            MessageBox.Show("画面起動時に予期しないエラーが発生しました。" & vbCrLf _
                            & "再度システムを起動してください。" & vbCrLf _
                            & "【エラーメッセージ】" + ex.Message, DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The worker starts on Shown rather than Load, so the dialog is already visible when progress
    ''' reports arrive.
    ''' </summary>
    Private Sub UTL3PM0301_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Try
            'バックグランドで指定処理開始          
            bgwUTL3PM03.RunWorkerAsync()
        Catch ex As Exception
            'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= AbortEnd）
            FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
            LogError("画面表示時に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            MessageBox.Show("画面表示時に予期しないエラーが発生しました。" & vbCrLf _
                            & "再度システムを起動してください。" & vbCrLf _
                            & "【エラーメッセージ】" + ex.Message, DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' While the worker runs, this close is refused and cancellation is requested instead.
    ''' RunWorkerCompleted later calls Close again, and by then IsBusy is False, so the second close
    ''' goes through.
    ''' </summary>
    Private Sub UTL3PM0301_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        SyncLock _LockComplete
            'バックグランド発生している処理を中止する（ここから）
            If bgwUTL3PM03.IsBusy Then
                Me.ProgressBar1.Value = 0
                'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= AbortEnd）
                FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
                LogWarn("バックグラウンド処理はビジーです。[IsBusy=" + bgwUTL3PM03.IsBusy.ToString() + "]")
                'バックグラウンド処理の終了後に画面を閉じる
                bgwUTL3PM03.CancelAsync()
                e.Cancel = True
            End If

            ' This also fires on the error path, since only a user cancel sets _IsCancelEnd.
            If Not Me.IsComplete AndAlso Not _IsCancelEnd Then
                Me.ProgressBar1.Value = 0
                'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= AbortEnd）
                FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
                LogWarn("バックグラウンド処理が完了する前に画面が終了しました。[IsComplete=" + Me.IsComplete.ToString() + "]")
            End If
            'バックグランド発生している処理を中止する（ここまで）
        End SyncLock
    End Sub

#End Region

#Region "BackgroundWorkerイベント定義"

    ''' <summary>
    ''' Runs on a worker thread in a fixed order: check the list file, parse it, total the sizes,
    ''' then download and extract each module. Every failure is caught and turned into e.Cancel =
    ''' True with _ErrorFlag set, so RunWorkerCompleted sees it as Cancelled rather than as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgwUTL3PM03.DoWork

        Dim ModuleArrangeList As New ArrayList
        Dim TotalModuleSize As Integer
        Dim ProgressDoneValue As Integer = 0
        Dim ProgressPerValue As New Integer
        Dim DownloadErrorMessage As String = String.Empty
        Dim DownloadCancelMessage As String = String.Empty

        Try
            LogInfo("プログラムメンテナンスモジュール更新処理を開始します。")
            SyncLock _LockComplete
                Me.IsComplete = False
            End SyncLock

            '★引数ファイルチェック
            If My.Computer.FileSystem.FileExists(FlowControlModule.TempFilePath) = False Then
                LogError("[ " + FlowControlModule.TempFilePath + " ]が見つかりません。")
                _ErrorMsg = "プログラムメンテナンスモジュール更新判定結果ファイルが見つかりません。"
                _ErrorFlag = True
                e.Cancel = True
                Return
            End If

            '★引数解析・妥当性チェック
            ModuleArrangeList = CommandLineAnalize(FlowControlModule.TempFilePath)

            '★ダウンロードモジュールのトータルサイズを求める
            TotalModuleSize = CalcModuleTotalSize(ModuleArrangeList)

            '●ダウンロードモジュール分繰り返し

            'ModuleDownloadServiceクラスインスタンス化
            Dim moduleDownloadService As New ModuleDownloadService()

            LogInfo("モジュールのダウンロード及び展開を開始します。")
            'プログレスバー０に初期化
            Me.bgwUTL3PM03.ReportProgress(0, makeLavelFilePerFile(0, TotalModuleSize))
            For Each Module_list As ModuleList In ModuleArrangeList
                Try
                    LogInfo("【対象ファイル】" + Module_list.FileId + " の更新を開始します。")
                    '****************************'
                    '***モジュールダウンロード部***'
                    '****************************'

                    'ダウンロード開始
                    LogDebug(".....ダウンロード開始")
                    Dim byteFile As Byte() = moduleDownloadService.GetModule(Module_list.FileId)
                    LogDebug(".....ダウンロード完了")

                    '****************************'
                    '*******モジュール展開部*******'
                    '****************************'

                    'ディレクトリが無ければディレクトリ作成
                    If My.Computer.FileSystem.DirectoryExists(Module_list.LocalPath) = False Then
                        My.Computer.FileSystem.CreateDirectory(Module_list.LocalPath)
                        LogInfo(".....展開先ディレクトリを作成しました：" & Module_list.LocalPath)
                    End If

                    'ZIPファイルを上書き展開
                    LogDebug(".....ZIPファイル展開開始")
                    ' The zip is read entirely from memory. Each entry's path is checked just
                    ' before it is extracted, so entries extracted earlier in the same archive
                    ' stay on disk if a later one fails the check.
                    Using z As ZipFile = ZipFile.Read(New MemoryStream(byteFile))
                        For Each e_z As ZipEntry In z
                            '展開先フォルダ外を指すエントリは展開しない
                            If Not IsInsideFolder(Module_list.LocalPath, e_z.FileName) Then
                                Throw New IOException("展開先フォルダ外のパスを含むエントリです：" & e_z.FileName)
                            End If
                            'すべてのデータを上書きで解凍
                            e_z.Extract(Module_list.LocalPath, ExtractExistingFileAction.OverwriteSilently)
                        Next e_z
                    End Using
                    LogDebug(".....ZIPファイル展開完了")
                Catch ex As Exception
                    LogError("モジュールのダウンロード及び展開中に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
                    _ErrorMsg = ex.Message + " Target File ID :" + Module_list.FileId
                    _ErrorFlag = True
                    e.Cancel = True
                    Return
                End Try
                ' Progress advances by the size declared in the list, not by the number of bytes
                ' actually downloaded.
                ProgressDoneValue += Module_list.FileSize
                '変更前プログレスバー減算不具合対応 for  JT00761/JIRA.283  11/25/2015  place from here
                '百分率を求める
                ProgressPerValue = CInt(ProgressDoneValue / TotalModuleSize * 100)
                'プログレスバーに反映
                Me.bgwUTL3PM03.ReportProgress(ProgressPerValue, makeLavelFilePerFile(ProgressDoneValue, TotalModuleSize))
                '変更前プログレスバー減算不具合対応 for  JT00761/JIRA.283  11/25/2015  place to here

                'キャンセルチェック            
                If Me.bgwUTL3PM03.CancellationPending Then
                    'キャンセルチェック
                    e.Cancel = True
                    LogInfo(".....メインスレッドからキャンセルが通知された為、モジュールのダウンロード及び展開を中止します。")
                    'バグ№573 センター不具合 20151207 追加（ここから）
                    SyncLock _LockButtonClick
                        Me.IsButtonClicked = False
                    End SyncLock
                    'バグ№573 センター不具合 20151207 追加（ここまで）
                    Return
                End If
                LogInfo("....." + Module_list.FileId + "を更新しました。")
            Next
            ' The last report forces 100% with the label "total / total".
            Me.bgwUTL3PM03.ReportProgress(100, makeLavelFilePerFile(TotalModuleSize, TotalModuleSize))
            LogInfo("モジュールのダウンロード及び展開が終了しました。")

            ' IsComplete is set inside the lock, so Closing and RunWorkerCompleted never read it
            ' mid-update.
            SyncLock _LockComplete
                Me.IsComplete = True
            End SyncLock

        Catch ex As Exception
            ' Reached for failures outside the per-module loop body, such as a bad list file or a
            ' failed size total.
            LogError("プログラムメンテナンスで予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            _ErrorMsg = ex.Message
            _ErrorFlag = True
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork returns and maps its result to an end type. Not complete
    ''' and not cancelled gives an abort. Cancelled without _ErrorFlag is a user cancel. Cancelled
    ''' with _ErrorFlag is an error end. Anything else is success.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwUTL3PM03.RunWorkerCompleted
        SyncLock _LockComplete
            '完了していてキャンセルされていない場合、中断
            If Not Me.IsComplete AndAlso Not e.Cancelled Then
                'プログレスバー０に初期化
                Me.ProgressBar1.Value = 0
                'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= AbortEnd）
                FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
                LogError("処理が中断されました。")
                MessageBox.Show("処理が中断されました。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf e.Cancelled AndAlso Not _ErrorFlag Then
                'キャンセルされていて、エラーフラグが立っていない場合、中止メッセージ表示                             
                'プログレスバー０に初期化
                Me.ProgressBar1.Value = 0
                'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= CalcelEnd）
                FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.CancelEnd
                ' This flag keeps the Closing handler, triggered by Close below, from logging the
                ' incomplete-close warning.
                _IsCancelEnd = True
                LogInfo("処理をキャンセルしました。")
                MessageBox.Show("処理をキャンセルしました。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf e.Cancelled AndAlso _ErrorFlag Then
                'キャンセルされていて、エラーフラグが立っている場合、ユーザにエラー表示し、予期しないエラーで終了としてUTL01へ戻す。
                'ErrorMessageをログに出力する。
                'プログレスバー０に初期化
                Me.ProgressBar1.Value = 0
                'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= AbortEnd）
                FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.AbortEnd
                LogInfo("処理がエラー終了しました。[" + _ErrorMsg + "]")
                ' On the error path, a user who is not an administrator gets a message that
                ' administrator rights are needed, whatever the logged error was.
                If IsAdministrators() Then
                    MessageBox.Show("プログラムメンテナンスでエラーが発生した為、終了します。" + vbCrLf + "再度システムを起動してください。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show("プログラムメンテナンスは管理者権限が必要です。" + vbCrLf + "管理者権限を持つユーザーで再度実行してください。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                'フォーム終了状態作成（Ｅｎｄｔｐｙｅ= SuccessEnd）
                FlowControlModule.EndTypeUTL3PM0301 = FlowControlModule.EndType.SuccessEnd
                LogInfo("処理が正常終了しました。")
            End If
        End SyncLock
        ' Every branch ends here; IsBusy is already False, so the Closing handler lets this close
        ' through.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call; the percentage always stays within 0 to
    ''' 100.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgwUTL3PM03.ProgressChanged
        'ラベルとプログレスバーをコントロール
        Me.ProgressBar1.Value = e.ProgressPercentage
        LabelPercent.Text = String.Format("{0}%", e.ProgressPercentage)
        '変更前プログレスバー表記不具合対応 for  JT00761/JIRA.258  11/24/2015  place from here
        If e.UserState IsNot Nothing Then
            ' UserState carries the KB label built by makeLavelFilePerFile.
            LabelFilePerFile.Text = e.UserState.ToString
        End If
        '変更前プログレスバー表記不具合対応 for  JT00761/JIRA.258  11/24/2015  place to here
    End Sub
#End Region

    ''' <summary>
    ''' キャンセルボタン押下処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tsbESC_Click(sender As Object, e As EventArgs) Handles tsbESC.Click
        LogInfo("キャンセルボタンがクリックされました。")
        'バグ№573 センター不具合 20151207 修正（ここから）
        'キャンセル処理を発行後は2度実施しないようにする
        SyncLock _LockButtonClick
            ' Only the first click requests cancellation; later clicks return until the worker
            ' clears the flag.
            If Me.IsButtonClicked Then
                Return
            End If
            Me.IsButtonClicked = True
        End SyncLock
        bgwUTL3PM03.CancelAsync()
        'バグ№573 センター不具合 20151207 修正（ここまで）
    End Sub

    ''' <summary>
    ''' キー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UTL3PM0301_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                ' Escape goes through the button, so it is subject to the same single-cancel
                ' guard.
                tsbESC.PerformClick()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' 引数解析メソッド
    ''' </summary>
    ''' <param name="tempFilePath">一時ファイルパス</param>
    ''' <returns>解析結果格納コレクション</returns>
    ''' <remarks></remarks>
    Private Function CommandLineAnalize(tempFilePath As String) As ArrayList

        '一時ファイルから引数を取り出す
        Dim fileStrings As String = My.Computer.FileSystem.ReadAllText(tempFilePath)

        'コレクション生成
        Dim _ModuleList As New ArrayList

        'ドメインクラス生成用ループ
        For Each temp As String In fileStrings.Split(","c)
            Dim tempList As New ModuleList

            'ドメインクラス生成
            Dim line() As String = temp.Split("|"c)
            ' The file holds comma-separated entries of the form localPath|fileId|size. A segment
            ' with fewer than three parts, including an empty one, throws
            ' IndexOutOfRangeException, and a non-numeric size throws FormatException.
            tempList.LocalPath = line(0)
            tempList.FileId = line(1)
            tempList.FileSize = Convert.ToInt32(line(2))

            'コレクションにセット
            _ModuleList.Add(tempList)

        Next

        Return _ModuleList
    End Function

    ''' <summary>
    ''' ダウンロードモジュールの合計ファイルサイズをバイト単位で求める
    ''' </summary>
    ''' <param name="moduleArrayList">更新対象モジュールリスト</param>
    ''' <returns>指定モジュールの合計ファイルサイズ</returns>
    ''' <remarks></remarks>
    Private Function CalcModuleTotalSize(ByRef moduleArrayList As ArrayList) As Integer
        ' The sum uses checked Integer arithmetic, so sizes totalling more than Integer.MaxValue
        ' throw OverflowException.
        Dim TotalSize As Integer = 0
        For Each tempModule As ModuleList In moduleArrayList
            TotalSize = TotalSize + tempModule.FileSize
        Next
        Return TotalSize
    End Function

    ''' <summary>
    ''' プログレスバーのラベルに表示する文字列を作成
    ''' </summary>
    ''' <param name="downloadFileSize">ダウンロードファイルサイズ</param>
    ''' <param name="moduleTotalSize">モジュール合計サイズ</param>
    ''' <returns>演算した文字列</returns>
    ''' <remarks></remarks>
    Private Function makeLavelFilePerFile(downloadFileSize As Integer, moduleTotalSize As Integer) As String
        ' Integer division here yields a Double, which Math.Round rounds half to even. For
        ' example, 1536000 bytes gives 1500, shown as "1,500KB", and 512 bytes gives 0.5, which
        ' rounds to 0.
        Return String.Format("{0:#,0}KB / {1:#,0}KB", Math.Round(downloadFileSize / 1024), Math.Round((moduleTotalSize / 1024)))
    End Function

    ''' <summary>
    ''' ZIPエントリの展開先が指定フォルダ配下に収まるか確認します
    ''' </summary>
    ''' <param name="baseFolder">展開先フォルダ</param>
    ''' <param name="entryName">ZIPエントリ名</param>
    ''' <returns>フォルダ配下であればTrue</returns>
    ''' <remarks></remarks>
    Private Function IsInsideFolder(baseFolder As String, entryName As String) As Boolean
        ' Adding a trailing separator stops a sibling folder from passing the prefix test; for
        ' example "C:\app2\x" does not start with "C:\app\".
        Dim basePath As String = Path.GetFullPath(baseFolder)
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath &= Path.DirectorySeparatorChar
        End If
        ' GetFullPath resolves ".." segments, so with the base "C:\app\" the entry "..\x.dll"
        ' becomes "C:\x.dll" and fails the check below.
        Dim targetPath As String = Path.GetFullPath(Path.Combine(basePath, entryName))
        ' The comparison ignores case because Windows paths are case-insensitive.
        Return targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' 現在のユーザーが管理者であるか確認します
    ''' </summary>
    ''' <returns>管理者であればTrue</returns>
    ''' <remarks></remarks>
    Private Function IsAdministrators() As Boolean
        '現在のユーザーのIDを取得する
        Dim wi As System.Security.Principal.WindowsIdentity = _
            System.Security.Principal.WindowsIdentity.GetCurrent()
        'WindowsPrincipalオブジェクトを作成する
        Dim wp As New System.Security.Principal.WindowsPrincipal(wi)

        '管理者であるか調べる
        Return wp.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
    End Function

#Region "ログ共通処理"
    ''' <summary>
    ''' デバッグログ出力用
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub LogDebug(message As String)
        ' Every log helper tags its entry with this form's namespace and the Windows user name.
        UTL2LO03.Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, message)
    End Sub

    ''' <summary>
    ''' エラーログ出力用
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub LogError(message As String)
        UTL2LO03.Logger.AppLog.Error(Me.GetType.Namespace, Environment.UserName, message)
    End Sub

    ''' <summary>
    ''' インフォログ出力用
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub LogInfo(message As String)
        UTL2LO03.Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, message)
    End Sub

    ''' <summary>
    ''' ウォーニングログ出力用
    ''' </summary>
    ''' <param name="message"></param>
    ''' <remarks></remarks>
    Private Sub LogWarn(message As String)
        UTL2LO03.Logger.AppLog.Warn(Me.GetType.Namespace, Environment.UserName, message)
    End Sub
#End Region

    '色設定
    Private Shared Sub SetDisplayColor()
        '表示色を決定
        Dim displayColorName As String = String.Empty
        ' The same fixed ID is used both to read the colour name and to apply it.
        Dim sessionAccessId As String = "未ログイン"

        ' Initialize must run before Read, and all of its arguments come from ConfigReader, so a
        ' missing key passes an empty string.
        ConfigWriter.Initialize(ConfigReader.getConfigStr("LocalConfig"), ConfigReader.getConfigStr("UTL_DisplayColor.xml"), ConfigReader.getConfigStr("CONF_ROOT"), ConfigReader.getConfigStr("DisplayColor"), ConfigReader.getConfigStr("ColorPattern"))
        displayColorName = ConfigWriter.Read(sessionAccessId)

        '表示色を設定
        DisplayColor.SetDisplayColor(sessionAccessId, displayColorName)
    End Sub

End Class
