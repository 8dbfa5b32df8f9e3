' Shows a progress form that, once displayed, fetches the recent module list on a
' BackgroundWorker, stores it in FlowControlModule.ModuleList and then closes itself. Shown starts
' the worker. DoWork reports progress to ProgressChanged and leaves flags that RunWorkerCompleted
' turns into EndTypeUTL3PM0101 (success, cancel or abort) before it calls Close. The ESC button or
' the Escape key asks the worker to cancel. Closing records an abort if the form goes away before
' the run finished. The completion flag and the click flag are shared between threads, and each is
' only touched under its own lock object.
Imports UTL2LO03
Imports UTL2LO03.Logger
Imports UTL2LO03.Logger.AppLog

Public Class UTL3PM0101

#Region " 定数の定義 "
    ''' <summary>
    ''' Caption of every message box shown by RunWorkerCompleted.
    ''' </summary>
    Private Const DialogTitle As String = "CASH RADAR PBシステム プログラムメンテナンス"
#End Region

#Region " スレッド間共有変数 "

    'エラーフラグ/メッセージ
    Private _ErrorFlag As Boolean = False
    ''' <summary>
    ''' The DoWork catch block sets this and _ErrorFlag on the worker thread. RunWorkerCompleted
    ''' reads them on the UI thread only when the run ended cancelled, to pick the error branch and
    ''' log the message.
    ''' </summary>
    Private _ErrorMsg As String = String.Empty

    'キャンセル終了フラグ
    Private _IsCancelEnd As Boolean = False

    '処理完了フラグ
    Private _IsComplete As Boolean = False
    Private Property IsComplete() As Boolean
        Get
            Return _IsComplete
        End Get
        Set(ByVal value As Boolean)
            _IsComplete = value
        End Set
    End Property
    ''' <summary>
    ''' Guards IsComplete, so DoWork's updates and the checks made by Closing and RunWorkerCompleted
    ''' do not interleave.
    ''' </summary>
    Private _LockComplete As New Object

    'ボタンクリックフラグ
    Private _IsButtonClicked As Boolean = False
    Private Property IsButtonClicked() As Boolean
        Get
            Return _IsButtonClicked
        End Get
        Set(ByVal value As Boolean)
            _IsButtonClicked = value
        End Set
    End Property
    ''' <summary>
    ''' Guards IsButtonClicked. The first ESC click sets the flag, and only DoWork's cancellation
    ''' path clears it, so later clicks are ignored until then.
    ''' </summary>
    Private _LockButtonClick As New Object

#End Region

#Region " Form1モジュールメソッド "

#Region "【UTL3PM0101_Load】"
    '************************************************************************************************
    '* 処理概要   : フォームロード処理を行う
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub UTL3PM0101_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies the color pattern read from config before the form's own back color is assigned
        ' below.
        Call SetDisplayColor()

        SuperForm.SetImage(tsbESC, "ESC")

        ' フォーム
        Me.Text = "プログラムメンテナンス"
        Me.BackColor = DisplaySettings.ColorIds.CLR_Frm1_All_Back

        ' ツールチップ表示
        tsBottom.ShowItemToolTips = False

    End Sub

#End Region
    
#Region "【UTL3PM0101_Shown】"
    '************************************************************************************************
    '* 処理概要   : 画面表示完了時処理を行う()
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub UTL3PM0101_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        '非同期処理開始
        Me.BackgroundWorker1.RunWorkerAsync()

    End Sub
#End Region

#Region "【UTL3PM0101_Closing】"
    '************************************************************************************************
    '* 処理概要   : 画面クロース時処理を行う()
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub UTL3PM0101_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'バックグラウンド処理完了状態確認
        SyncLock _LockComplete

            'バックグラウンド処理が完了処理を終える前に呼ばれた場合異常終了
            If BackgroundWorker1.IsBusy Then
                ' Closing while the worker still runs, for example when the user closes the
                ' window, records an abort. The close itself is not cancelled.
                ProgressBar1.Value = 0
                EndTypeUTL3PM0101 = EndTypeEnum.AbortEnd
                AppLog.Warn(Me.GetType.Namespace, Environment.UserName, "バックグラウンド処理はビジーです。[IsBusy=" & BackgroundWorker1.IsBusy.ToString() & "]")
            End If

            'バックグラウンド処理が完了処理を終える前に呼ばれた場合異常終了
            If IsComplete = False AndAlso _IsCancelEnd = False Then
                ' Also reached after the abort and error branches of RunWorkerCompleted, since
                ' neither sets IsComplete or _IsCancelEnd, so those runs log this warning too.
                ' After success or cancel it is skipped.
                ProgressBar1.Value = 0
                EndTypeUTL3PM0101 = EndTypeEnum.AbortEnd
                AppLog.Warn(Me.GetType.Namespace, Environment.UserName, "バックグラウンド処理が完了する前に画面が終了しました。[IsComplete=" & IsComplete.ToString() & "]")
            End If

        End SyncLock

    End Sub
#End Region

#Region "【BackgroundWorker1_DoWork】"
    '************************************************************************************************
    '* 処理概要   : 別スレッドで実行する処理を記述する
    '* パラメータ : sender
    '*            : e
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        
        ' Each outcome reaches RunWorkerCompleted through IsComplete, e.Cancel (seen there as
        ' e.Cancelled) and _ErrorFlag.
        Try

            '処理完了フラグ更新（初期化）
            SyncLock _LockComplete
                ' Reset first, so Closing treats the run as unfinished until the list has been
                ' stored.
                IsComplete = False
            End SyncLock
            
            'プログレスバー進捗率更新
            AppLog.Debug(Me.GetType.Namespace, Environment.UserName, "プログレスバー初期化")
            Me.BackgroundWorker1.ReportProgress(0)

            'BackgroundWorkerのキャンセル通知チェック
            If Me.BackgroundWorker1.CancellationPending Then
                ' Cancellation is checked only here, before the fetch. An ESC press after this
                ' point does not stop the run, which then ends as a success.
                e.Cancel = True '処理中止フラグON
                AppLog.Info(Me.GetType.Namespace, Environment.UserName, ".....メインスレッドからキャンセルが通知された為、モジュールのダウンロード及び展開を中止します。")

                'ボタンクリックフラグ更新(解除)
                SyncLock _LockButtonClick
                    IsButtonClicked = False
                End SyncLock

                'バックグラウンド処理キャンセル終了
                Return
            End If
            
            Dim moduleService As New ModuleListService()
            ' Progress 50 is sent before GetRecentModuleList runs, so the bar shows half while the
            ' list is fetched.
            Me.BackgroundWorker1.ReportProgress(50)

            FlowControlModule.ModuleList = moduleService.GetRecentModuleList

            Me.BackgroundWorker1.ReportProgress(100)

            '処理完了フラグ更新
            SyncLock _LockComplete
                ' Set only after the list is stored, so an exception from the service leaves it
                ' False.
                IsComplete = True
            End SyncLock

        Catch ex As Exception
            AppLog.Error(Me.GetType.Namespace, Environment.UserName, "プログラムメンテナンスで予期しないエラーが発生しました。【エラーメッセージ】" & ex.Message)
            _ErrorMsg = ex.Message
            _ErrorFlag = True
            ' Setting e.Cancel makes e.Cancelled True in RunWorkerCompleted, where _ErrorFlag then
            ' tells this error apart from a user cancel.
            e.Cancel = True '処理中止フラグON
        End Try

    End Sub
#End Region

#Region "【BackgroundWorker1_RunWorkerCompleted】"
    '************************************************************************************************
    '* 処理概要   : BackgroundWorker1の処理が完了した時に発生するイベントの処理を記述する
    '* パラメータ :
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        '処理終了種別(正常・異常・キャンセル)を設定する
        'バックグラウンド処理完了状態確認
        SyncLock _LockComplete

            '※デリゲートは呼び出し元スレッドで実行されるので何カ所からも呼ばれることを想定して作ること
            'バックグラウンド処理が完了処理を終える前に呼ばれた場合異常終了
            If IsComplete = False AndAlso e.Cancelled = False Then
                ' Traced outcomes: ESC before the check gives Cancelled=True with
                ' _ErrorFlag=False, so CancelEnd. An exception from GetRecentModuleList gives
                ' Cancelled=True with _ErrorFlag=True, so AbortEnd with the error dialog. A normal
                ' run gives IsComplete=True with Cancelled=False, so SuccessEnd. This first branch
                ' covers a run that ended with neither IsComplete nor cancellation set.
                ProgressBar1.Value = 0
                EndTypeUTL3PM0101 = EndTypeEnum.AbortEnd
                '異常終了
                AppLog.Error(Me.GetType.Namespace, Environment.UserName, "処理が中断されました。")
                MessageBox.Show("処理が中断されました。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

                'バックグラウンド処理完了していたとき
            ElseIf e.Cancelled AndAlso _ErrorFlag = False Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0101 = EndTypeEnum.CancelEnd
                ' Only this branch sets the flag. Closing, which runs when Close is called below,
                ' then leaves CancelEnd in place instead of overwriting it with AbortEnd.
                _IsCancelEnd = True
                'キャンセル終了
                AppLog.Info(Me.GetType.Namespace, Environment.UserName, "処理をキャンセルしました。")
                MessageBox.Show("処理をキャンセルしました。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                'バックグラウンド処理完了していたとき
            ElseIf e.Cancelled AndAlso _ErrorFlag Then
                ProgressBar1.Value = 0
                EndTypeUTL3PM0101 = EndTypeEnum.AbortEnd
                '異常終了
                AppLog.Error(Me.GetType.Namespace, Environment.UserName, "処理がエラー終了しました。[" & _ErrorMsg & "]")
                MessageBox.Show("プログラムメンテナンスでエラーが発生した為、終了します。" & ControlChars.NewLine &
                                "再度システムを起動してください。", DialogTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                '正常終了
                EndTypeUTL3PM0101 = EndTypeEnum.SuccessEnd
                ' Only this branch leaves the bar at 100; every other branch resets it to 0.
                AppLog.Info(Me.GetType.Namespace, Environment.UserName, "処理が正常終了しました。")
            End If

        End SyncLock

        '後処理

        '画面を閉じる
        Me.Close()
        
    End Sub
#End Region

#Region "【BackgroundWorker1_ProgressChanged】"
    '************************************************************************************************
    '* 処理概要   : ReportProgress()が呼ばれた時に発生するイベントの処理を記述する
    '* パラメータ :
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub BackgroundWorker1_ProgressChanged(sender As System.Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        ' Runs on the UI thread, so the bar is set directly. DoWork sends the values 0, 50 and
        ' 100.
        ProgressBar1.Value = e.ProgressPercentage

    End Sub
#End Region

#Region "【tsbESC_Click】"
    '************************************************************************************************
    '* 処理概要   : [tsbESC]ボタンのクリック処理を行う
    '* パラメータ :
    '* 戻り値     : 
    '************************************************************************************************
    Private Sub tsbESC_Click(sender As Object, e As EventArgs) Handles tsbESC.Click
        AppLog.Info(Me.GetType.Namespace, Environment.UserName, "キャンセルボタンがクリックされました。")
        
        'ダブル操作クリック抑止
        SyncLock _LockButtonClick
            ' The flag is tested and set inside one lock, so only the first of several quick
            ' clicks or Escape presses reaches CancelAsync.
            If IsButtonClicked Then
                Return
            End If
            IsButtonClicked = True
        End SyncLock

        'キャンセル
        Me.BackgroundWorker1.CancelAsync()

    End Sub
#End Region

#Region "【KeyDown】"
    '************************************************************************************************
    '* 処理概要   : 操作ボタン押下処理
    '*            : ([PageUp]、[PageDown]、[Home]、[End]、[Ins]キーは消す)
    '* パラメータ : sender
    '*            : e
    '* 戻り値     : 
    '* 備考       : [PageUp]　　　　：ページアップ
    '*            : [PageDown]　　　：ページダウン
    '*            : [Home]　　　　　：先頭項目へ
    '*            : [End]　　　　　　：最終項目へ
    '*            : [Ins]　　　　　　：項目追加
    '*            : [Delete]　　　　 ：項目削除
    '*            : [Escape]　　　　 ：終了
    '************************************************************************************************
    Private Sub UTL3PM0101_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Only Escape is handled. It goes through tsbESC.PerformClick, so the key and the button
        ' share the double-click guard.
        Select Case e.KeyCode
            Case Keys.Escape
                '取消
                tsbESC.PerformClick()
        End Select

    End Sub
#End Region

#End Region

#Region " Privateメソッド "

#Region "【SetDisplayColor】"
    '************************************************************************************************
    '* 処理概要   : 画面色設定
    '* 戻り値     : 
    '************************************************************************************************
    Private Shared Sub SetDisplayColor()

        Dim colorVal As String = String.Empty
        ' The fixed id 未ログイン is the key looked up, so the colors chosen do not vary with any user.
        Dim colorId As String = "未ログイン"

        ' Initialize is called before Read on every load, pointing ConfigWriter at the values
        ' ConfigReader returns for these five keys.
        ConfigWriter.Initialize(ConfigReader.getConfigStr("LocalConfig"), ConfigReader.getConfigStr("UTL_DisplayColor.xml"),
                                ConfigReader.getConfigStr("CONF_ROOT"), ConfigReader.getConfigStr("DisplayColor"),
                                ConfigReader.getConfigStr("ColorPattern"))
        colorVal = ConfigWriter.Read(colorId)

        ' The id and the value read for it are passed on together.
        DisplayColor.SetDisplayColor(colorId, colorVal)

    End Sub
#End Region

#End Region

End Class
