Imports UTL2LO03

''' <summary>
''' Form that, once shown, compares every entry of FlowControlModule.ModuleList with the local disk
''' on a BackgroundWorker. It writes the modules that need updating to
''' FlowControlModule.UTL3PM02_Args, stores the outcome in EndTypeUTL3PM0102 and then closes itself.
''' </summary>
Public Class UTL3PM0102

#Region " <定義領域> "

    '=================================================
    '定数定義
    '=================================================
    Private Const DialogTitle As String = "CASH RADAR PBシステム プログラムメンテナンス"

    '=================================================
    '変数定義
    '=================================================
    Private _ErrorFlag As Boolean = False
    ''' <summary>
    ''' _ErrorFlag and _ErrorMsg are written by DoWork on the worker thread. RunWorkerCompleted
    ''' reads them on the UI thread to tell an error exit from a user cancel, since both arrive as
    ''' Cancelled.
    ''' </summary>
    Private _ErrorMsg As String = String.Empty
    ''' <summary>
    ''' Guarded by _LockComplete. It is True only after DoWork has checked every module and
    ''' published the argument string, and Closing uses it to decide whether a close was premature.
    ''' </summary>
    Private _IsComplete As Boolean = False
    ''' <summary>
    ''' Guarded by _LockButtonClick. It stops repeated ESC clicks from requesting cancellation
    ''' again, and DoWork clears it once it has honoured a cancel.
    ''' </summary>
    Private _IsButtonClicked As Boolean = False
    Private _LockComplete As Object = New Object
    Private _LockButtonClick As Object = New Object
    ''' <summary>
    ''' Set by Closing so that a later RunWorkerCompleted shows no dialog and does not close or
    ''' change EndTypeUTL3PM0102 again.
    ''' </summary>
    Private _IsClosed As Boolean = False
    ''' <summary>
    ''' Set when RunWorkerCompleted handles a user cancel, so the Closing raised by its Me.Close
    ''' does not log that exit as abnormal.
    ''' </summary>
    Private _IsCancelled As Boolean = False

    '=================================================
    'プロパティ定義
    '=================================================
    Private Property IsComplete() As Boolean
        Get
            Return _IsComplete
        End Get
        Set(ByVal value As Boolean)
            _IsComplete = value
        End Set

    End Property
    Private Property IsButtonClicked() As Boolean
        Get
            Return _IsButtonClicked
        End Get
        Set(ByVal value As Boolean)
            _IsButtonClicked = value
        End Set

    End Property
#End Region

#Region " <処理領域> "

    '''-------------------------------------------------------
    ''' <処理概要>フォームロード処理</処理概要>
    '''-------------------------------------------------------
    Private Sub UTL3PM0102_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '=================================================
        '設定ファイルに定義された色コードでフォーム色を更新
        '=================================================
        SetDisplayColor()

        '=================================================
        'フォームデザイン設定処理
        '=================================================
        '共通ボタン作成(全フォーム共通)
        Call SuperForm.SetImage(tsbESC, "ESC")
        Me.Text = "プログラムメンテナンス"

        '背景色の設定
        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back

        tsBottom.ShowItemToolTips = False

    End Sub
    ''' <summary>
    ''' Shown fires after the form is first displayed, so the worker starts only once the progress
    ''' bar and labels are on screen.
    ''' </summary>
    Private Sub UTL3PM0102_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        'バックグラウンドスレッドの実行
        BackgroundWorker1.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' Closing runs both when the user closes mid-run and when RunWorkerCompleted calls Me.Close.
    ''' Holding _LockComplete keeps its checks from interleaving with the worker setting IsComplete.
    ''' </summary>
    Private Sub UTL3PM0102_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        '画面を閉じる処理がメインスレッドでの処理を終える前に走った場合
        SyncLock _LockComplete

            ' Cancellation is only requested, not awaited; the worker may still finish later, but
            ' _IsClosed makes its completion handler exit at once.
            If BackgroundWorker1.IsBusy Then
                '異常終了
                BackgroundWorker1.CancelAsync()
                ProgressBar1.Value = 0
                EndTypeUTL3PM0102 = EndTypeEnum.AbortEnd
                Logger.AppLog.Warn(Me.GetType.Namespace, Environment.UserName,
                                   "バックグラウンド処理はビジーです。[IsBusy=" & _
                                   BackgroundWorker1.IsBusy.ToString & "]")
            End If


            ' After a normal finish IsComplete is True, and after a user cancel _IsCancelled is
            ' True, so both skip this. On an error exit both are False, so this warning is logged
            ' even though EndType is already AbortEnd.
            If IsComplete = False AndAlso _IsCancelled = False Then
                '異常終了
                ProgressBar1.Value = 0
                EndTypeUTL3PM0102 = EndTypeEnum.AbortEnd
                Logger.AppLog.Warn(Me.GetType.Namespace, Environment.UserName,
                                   "バックグラウンド処理が完了する前に画面が終了しました。[IsComplete=" & _
                                   IsComplete.ToString & "]")
            End If
            _IsClosed = True
        End SyncLock

    End Sub
    '''-------------------------------------------------------
    ''' <処理概要>バックグラウンド処理</処理概要>
    '''-------------------------------------------------------
    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Each entry has the form LocalPath|FileId|FileSize from makeArgsValue, and the entries
        ' are joined with commas only if the whole loop completes.
        Dim moduleArgsList As New List(Of String)
        ' With an empty module list the loop never runs, so no division by zero occurs; the result
        ' is an empty argument string and a 100% report.
        Dim l_TotalModuleCount As Integer = FlowControlModule.ModuleList.Count
        Dim l_CheckedCount As Integer = 0
        Dim l_CheckOutPercent As Integer = 0

        Try

            '初期化
            SyncLock _LockComplete
                ' Reset under the same lock that Closing uses to read it, so a close during the
                ' run always sees the work as unfinished.
                IsComplete = False
            End SyncLock

            Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, "モジュールリストとローカルファイルの差分チェックを開始します。")

            '処理開始時
            BackgroundWorker1.ReportProgress(0, makeLavelFilePerFile(l_CheckedCount, l_TotalModuleCount))

            '差分チェッククラスの呼び出し
            For Each moduleInfo As ModuleList In FlowControlModule.ModuleList
                Try
                    Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                                       "【対象ファイル】" & moduleInfo.LocalPath & moduleInfo.FileId & " の差分チェックを開始します。")
                    Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, _
                                        ".....差分チェック開始")

                    ' A module missing locally is listed without any comparison; only existing
                    ' files go through isOldModule.
                    If My.Computer.FileSystem.FileExists(moduleInfo.LocalPath & moduleInfo.FileId) = True Then

                        'ファイルが存在する場合に最新化されているか否かを判定し、
                        '更新対象ならlistに追加
                        If isOldModule(moduleInfo) = True Then

                            '更新対象リスト作成
                            Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                                               ".....差分がありました。更新対象リストへリストアップします。")
                            moduleArgsList.Add(makeArgsValue(moduleInfo))
                        End If

                    Else
                        '更新対象リスト作成
                        Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                                           ".....ファイルが存在しませんでした。更新対象リストへリストアップします。")
                        moduleArgsList.Add(makeArgsValue(moduleInfo))
                    End If


                    'モジュールをなめてるカウンタ
                    l_CheckedCount += 1

                    '進捗率の計算
                    l_CheckOutPercent = CInt(l_CheckedCount / l_TotalModuleCount * 100)

                    '途中経過の表示
                    BackgroundWorker1.ReportProgress(l_CheckOutPercent, makeLavelFilePerFile(l_CheckedCount, l_TotalModuleCount))

                    Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, _
                                        ".....差分チェック終了")

                Catch ex As Exception

                    Dim textMsg As String = "モジュールリストとローカルファイルの差分チェック中に予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message
                    Logger.AppLog.Error(Me.GetType.Namespace, Environment.UserName, textMsg)

                    ' Setting e.Cancel makes RunWorkerCompleted see Cancelled=True, and together
                    ' with _ErrorFlag=True that routes it to the error branch, not the user-cancel
                    ' branch.
                    e.Cancel = True

                    _ErrorFlag = True
                    _ErrorMsg = ex.Message & " Target File :" & moduleInfo.FileId

                    ' Leaving here abandons the remaining modules, so UTL3PM02_Args is not written
                    ' and IsComplete stays False.
                    Return

                End Try
                ' Cancellation is polled only between modules, so a cancel request waits until the
                ' current file's check has finished.
                If BackgroundWorker1.CancellationPending Then
                    e.Cancel = True
                    Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                                       ".....メインスレッドからキャンセルが通知された為、" & _
                                       "モジュールリストとローカルファイルの差分チェックを中止します。")
                    SyncLock _LockButtonClick
                        ' Clearing the flag lets the ESC handler run again after the worker has
                        ' stopped.
                        IsButtonClicked = False
                    End SyncLock
                    Return
                End If
            Next
            '更新対象リストをUTL3PM02引き渡し用に文字列化
            FlowControlModule.UTL3PM02_Args = String.Join(",", moduleArgsList.ToArray())
            BackgroundWorker1.ReportProgress(100, makeLavelFilePerFile(l_CheckedCount, l_TotalModuleCount))
            Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                               "モジュールリストとローカルファイルの差分チェックが終了しました。")

            '処理完了
            '画面終了時点でスレッドが終了していない場合はスキップするため、排他制御をかけます。
            SyncLock _LockComplete
                ' Set last and under the lock: a Closing that takes the lock before this sees an
                ' unfinished run and marks AbortEnd, while one that comes after it treats the exit
                ' as normal.
                IsComplete = True
            End SyncLock

        Catch ex As Exception
            'プログラムメンテナンスでエラー発生
            Logger.AppLog.Error(Me.GetType.Namespace, Environment.UserName, _
                               "プログラムメンテナンスで予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            _ErrorMsg = ex.Message
            _ErrorFlag = True

            ' Like the per-module catch, this pairs e.Cancel with _ErrorFlag so the completion
            ' handler takes the error branch.
            e.Cancel = True
            Return
        End Try

    End Sub
    '''-------------------------------------------------------
    ''' <処理概要>バックグラウンド処理の状態</処理概要>
    '''-------------------------------------------------------
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        'バックグラウンド処理が正常に終わる前に処理が完了した場合
        SyncLock _LockComplete

            ' Closing has already set EndTypeUTL3PM0102 and the form is closing, so nothing more
            ' is done.
            If _IsClosed Then
                Exit Sub
            End If

            ' Worker ended neither complete nor cancelled; this is treated as an interruption and
            ' ends with AbortEnd.
            If IsComplete = False AndAlso e.Cancelled = False Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0102 = EndTypeEnum.AbortEnd
                Logger.AppLog.Error(Me.GetType.Namespace, Environment.UserName,
                                    "処理が中断されました。")
                MessageBox.Show("処理が中断されました。", _
                                 DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Me.Close inside the SyncLock runs Closing on this same UI thread, which
                ' re-enters _LockComplete; Monitor locks are reentrant, so this does not deadlock.
                Me.Close()
                Exit Sub
            End If

            ' Cancelled without an error means cancellation came from ESC, because a CancelAsync
            ' issued by Closing is skipped earlier through _IsClosed.
            If e.Cancelled = True AndAlso _ErrorFlag = False Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0102 = EndTypeEnum.CancelEnd
                ' Set before Me.Close so the Closing it triggers sees a deliberate cancel and does
                ' not log an abnormal end.
                _IsCancelled = True
                Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName,
                                   "処理をキャンセルしました。")
                MessageBox.Show("処理をキャンセルしました。", _
                                 DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Me.Close()
                Exit Sub
            End If

            ' Cancelled with _ErrorFlag set means DoWork caught an exception; _ErrorMsg holds its
            ' message and, for per-module failures, the file id.
            If e.Cancelled = True AndAlso _ErrorFlag = True Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0102 = EndTypeEnum.AbortEnd
                Logger.AppLog.Error(Me.GetType.Namespace, Environment.UserName,
                                    "処理がエラー終了しました。[" & _ErrorMsg & "]")
                MessageBox.Show("プログラムメンテナンスでエラーが発生した為、終了します。" & vbCrLf & _
                                 "再度システムを起動してください。", _
                                 DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                Me.Close()
                Exit Sub
            End If

            ' Only reached when IsComplete is True and not cancelled, so UTL3PM02_Args has been
            ' written.
            EndTypeUTL3PM0102 = EndTypeEnum.SuccessEnd
            Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                               "処理が正常終了しました。")

        End SyncLock

        ' Called after the lock is released, and the Closing it raises finds IsComplete True and
        ' leaves SuccessEnd unchanged.
        Me.Close()
    End Sub
    '''-------------------------------------------------------
    ''' <処理概要>バックグラウンド処理の進捗</処理概要>
    '''-------------------------------------------------------
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        ' DoWork reports only values from 0 to 100, by its initial 0, the per-module calculation
        ' and the final 100.
        ProgressBar1.Value = e.ProgressPercentage

        LabelPercent.Text = String.Format("{0}%", e.ProgressPercentage)

        ' A report without UserState updates only the bar and the percentage and keeps the
        ' previous file count text.
        If Not e.UserState Is Nothing Then
            LabelFilePerFile.Text = e.UserState.ToString
        End If

    End Sub

    Private Sub tsbESC_Click(sender As Object, e As System.EventArgs) Handles tsbESC.Click
        Logger.AppLog.Info(Me.GetType.Namespace, Environment.UserName, _
                           "キャンセルボタンがクリックされました。")

        '二重クリック対応
        SyncLock _LockButtonClick
            ' Only the first click goes through to CancelAsync; later clicks return here until
            ' DoWork clears the flag after stopping.
            If IsButtonClicked Then
                Return
            End If
            IsButtonClicked = True
        End SyncLock


        ' CancelAsync only sets CancellationPending; the worker stops at its next check between
        ' modules.
        BackgroundWorker1.CancelAsync()

    End Sub

    Private Sub UTL3PM0102_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        '=================================================
        'キー押下設定
        'ESC：処理終了
        '=================================================
        Select Case e.KeyCode

            Case Keys.Escape
                '処理終了
                tsbESC.PerformClick()

        End Select

    End Sub

    ''' <summary>
    ''' 引数のモジュールがPBサーバ上に存在するモジュールよりも古いバージョンか判定する
    ''' </summary>
    ''' <param name="moduleInfo">判定対象のモジュール情報</param>
    ''' <returns>Boolean型 True：更新が必要/False：更新が必要は無い</returns>
    Private Function isOldModule(ByRef moduleInfo As ModuleList) As Boolean

        Dim blnIsNeedChangeModule As Boolean = False
        Dim fileExt As String

        '拡張子を元EXEかDLLファイルか判定する
        fileExt = System.IO.Path.GetExtension(moduleInfo.LocalPath + moduleInfo.FileId)
        ' Extensions are compared ignoring case, so .EXE and .Dll also use the version check.
        If String.Compare(fileExt, ".exe", True) = 0 Or String.Compare(fileExt, ".dll", True) = 0 Then
            Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, _
                               ".....EXE又はDLLの為、バージョンを判定します。")

            ' Any difference in the version strings triggers an update, including a local version
            ' that is newer; String.Compare treats Nothing as less than any string, so a file
            ' without a version resource is updated unless the server version is also Nothing.
            Dim localVer As String = FileVersionInfo.GetVersionInfo(moduleInfo.LocalPath & moduleInfo.FileId).FileVersion
            Dim serverVer As String = moduleInfo.FileVersion

            If String.Compare(localVer, serverVer) = 0 Then
                blnIsNeedChangeModule = False
            Else
                blnIsNeedChangeModule = True
            End If

        Else
            '拡張子を元EXEかDLLファイル以外の場合
            Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, _
                   ".....EXE又はDLL以外の為、ファイル更新日付を判定します。")

            Dim localDate As DateTime = My.Computer.FileSystem.GetFileInfo(moduleInfo.LocalPath & moduleInfo.FileId).LastWriteTime
            Dim serverDate As DateTime = moduleInfo.LastUpdateDaytime

            ' Equality is checked to the tick, so a local timestamp that is earlier or later by
            ' any amount marks the file for update.
            If DateTime.Compare(localDate, serverDate) = 0 Then
                blnIsNeedChangeModule = False
            Else
                blnIsNeedChangeModule = True
            End If
        End If

        If blnIsNeedChangeModule Then
            Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, ".....更新が必要と判定されました。")
        Else
            Logger.AppLog.Debug(Me.GetType.Namespace, Environment.UserName, ".....更新不要と判定されました。")
        End If

        Return blnIsNeedChangeModule

    End Function
    ''' <summary>
    ''' 判定対象のモジュール情報を元に更新処理に渡す引数の文字列を作成します
    ''' 引数の形式 -> exe.path | file(module).id | exe.file.size
    ''' </summary>
    ''' <param name="moduleInfo">判定対象のモジュール情報</param>
    ''' <returns>String型 -> exe.path | file(module).id | exe.file.size</returns>
    Private Function makeArgsValue(ByRef moduleInfo As ModuleList) As String

        ' For example, LocalPath X\, FileId a.dll and FileSize 2048 give X\|a.dll|2048.
        Return String.Concat(moduleInfo.LocalPath, "|", moduleInfo.FileId, "|", _
                                moduleInfo.FileSize.ToString)

    End Function
    ''' <summary>
    ''' チェック済みのモジュール数、全モジュール数を元に経過表示用文字列を作成する
    ''' </summary>
    ''' <param name="checkedCount">チェック済みのモジュール数</param>
    ''' <param name="moduleListCount">全モジュール数</param>
    ''' <returns>現在のファイル数とチェック対照のモジュール数の文字列</returns>
    Private Function makeLavelFilePerFile(ByVal checkedCount As Integer, ByVal moduleListCount As Integer) As String
        ' The #,0 format groups thousands, so 1234 of 5000 shows as 1,234 and 5,000 with the
        ' current culture's separator.
        Return String.Format("{0:#,0}ファイル / {1:#,0}ファイル", checkedCount, moduleListCount)
    End Function
    '''-------------------------------------------------------
    ''' <処理概要>
    ''' 設定ファイルに定義された色コードでフォーム色を更新する
    ''' </処理概要>
    '''-------------------------------------------------------
    Private Shared Sub SetDisplayColor()
        ' Five settings from ConfigReader go to ConfigWriter.Initialize, and any missing key
        ' arrives there as an empty string; the fixed keyword is used for both the read and the
        ' colour update.
        Dim retstr As String = String.Empty
        Dim pstrKeyPress As String = "未ログイン"
        Call ConfigWriter.Initialize(ConfigReader.getConfigStr("LocalConfig"),
                                     ConfigReader.getConfigStr("UTL_DisplayColor.xml"),
                                     ConfigReader.getConfigStr("CONF_ROOT"),
                                     ConfigReader.getConfigStr("DisplayColor"),
                                     ConfigReader.getConfigStr("ColorPattern"))

        retstr = ConfigWriter.Read(pstrKeyPress)

        Call DisplayColor.SetDisplayColor(pstrKeyPress, retstr)
    End Sub

#End Region

End Class
