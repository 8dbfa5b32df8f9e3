' Event handlers and setup helpers for a seven-page registration wizard held in
' tabInitialRegister. The back (tsbF7) and next (tsbF8) buttons only assign
' tabInitialRegister.SelectedIndex. They choose the target page from shared state:
' IsRegisteredKakinJyouhou, IsRegisteredKanrishaJyouhou, the parsed KokyakuKanriStatus and
' CardKaishaId, so pages skipped on the way forward are also skipped on the way back.
' tabInitialRegister_Selected then sets the title, NowScreenId and button state for the page now
' shown. Next on the last page calls DoRegist, which calls RegistAllDataUnified and
' MakeLicencdFile and closes the dialog with outParams filled, and InitialRegister_FormClosing
' reads IsRegisteredLicenceFile to decide whether a close means success, a silent abort or an
' abort the user must confirm.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports UTL2LO03
Imports UTL2WC02.Constants
Imports UTL2WC02.DisplaySettings
Imports UTL2WC02.Scramble
Imports UTL2WC02.StartingCommunicator

Partial Public Class InitialRegister
    Inherits SuperDialog

#Region "メソッド"
    ''' <summary>
    ''' 戻るボタン押下処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tsbF7_Click(sender As Object, e As EventArgs) Handles tsbF7.Click
        ' Back only assigns a lower page index and validates nothing. Which lower page it picks
        ' depends on what is already registered, so the path back mirrors the path tsbF8 takes
        ' forward from the same state.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            LogInfo("戻るボタン押下")

            '' 課金顧客管理ステータス
            Dim kStat As Integer = CInt(IIf(String.IsNullOrEmpty(KokyakuKanriStatus), -1, KokyakuKanriStatus))
            ' kStat, set above, is -1 when KokyakuKanriStatus is Nothing or empty; otherwise CInt
            ' parses the text. Text that is not a number throws, the Catch below logs it, and the
            ' page does not change.
            LogInfo("顧客管理ステータス：" & kStat)

            ' Page indexes, as titled in tabInitialRegister_Selected: 0 licence ID, 1 product
            ' description, 2 company information, 3 payment explanation, 4 card information, 5
            ' system administrator, 6 completion. tsbF8 uses the same numbering.
            Select Case tabInitialRegister.SelectedIndex

                ' Page 0 is the first page, so there is nothing to go back to; it is also the only
                ' page where tabInitialRegister_Selected passes False as the first SetButtonStatus
                ' argument.
                Case 0
                    '' ※先頭なので何もしない

                Case 1
                    '' 端末個別ライセンスＩＤ登録
                    tabInitialRegister.SelectedIndex = 0

                Case 2
                    '' 商品説明
                    tabInitialRegister.SelectedIndex = 1

                ' Back from page 3 goes to page 1 when IsRegisteredKakinJyouhou is True, because
                ' Next from page 1 skips pages 2 to 4 in that state; otherwise it goes to page 2
                ' for any kStat.
                Case 3
                    '' 会社情報登録
                    If IsRegisteredKakinJyouhou Then
                        '' 登録済みの場合
                        tabInitialRegister.SelectedIndex = 1
                    Else
                        ' ご利用企業で会社情報登録が完了している場合
                        If kStat = 4 Then
                            tabInitialRegister.SelectedIndex = 2
                        Else
                            '' 未登録の場合
                            tabInitialRegister.SelectedIndex = 2
                        End If
                    End If

                ' Back from page 4: kStat 4 returns to page 2 because Next from page 2 jumps
                ' straight to page 5 for kStat 4, so page 3 is not part of that path; any other
                ' kStat returns to page 3.
                Case 4
                    '' 支払情報説明
                    If IsRegisteredKakinJyouhou Then
                        '' 登録済みの場合
                        tabInitialRegister.SelectedIndex = 1
                    Else
                        ' ご利用企業で会社情報登録が完了している場合
                        If kStat = 4 Then
                            tabInitialRegister.SelectedIndex = 2
                        Else
                            '' 未登録の場合
                            tabInitialRegister.SelectedIndex = 3
                        End If
                    End If

                ' Example for Back from page 5: IsRegisteredKakinJyouhou False, kStat -1 and
                ' CardKaishaId "0" give page 3, because Next from page 3 skips the card page when
                ' CardKaishaId is "0"; the same state with CardKaishaId "12" gives page 4.
                Case 5
                    '' カード情報登録
                    ''  ⇒ ご利用企業で課金情報登録完了済み、もしくはVIPの場合、戻れる装置がない
                    If IsRegisteredKakinJyouhou Then
                        '' 登録済みの場合
                        tabInitialRegister.SelectedIndex = 1
                    Else
                        ' ご利用企業で会社情報登録が完了している場合
                        If kStat = 4 Then
                            tabInitialRegister.SelectedIndex = 2
                        ElseIf CardKaishaId = "0" Then
                            '' 未登録かつVIPの場合
                            tabInitialRegister.SelectedIndex = 3
                        Else
                            tabInitialRegister.SelectedIndex = 4
                        End If
                    End If

                ' Back from page 6: when IsRegisteredKanrishaJyouhou is False, page 5 was on the
                ' forward path, so it returns there; when True, page 5 was skipped and the same
                ' choice made for page 5 is repeated here.
                Case 6
                    '' システム管理者情報登録
                    ''  ⇒ システム管理者情報、端末管理情報ともに登録完了済みの場合、戻れる装置がない
                    If IsRegisteredKanrishaJyouhou Then
                        '' システム管理者情報・集約数設定登録済みの場合
                        If IsRegisteredKakinJyouhou Then
                            '' 登録済みの場合
                            tabInitialRegister.SelectedIndex = 1
                        Else
                            ' ご利用企業で会社情報登録が完了している場合
                            If kStat = 4 Then
                                tabInitialRegister.SelectedIndex = 2
                            ElseIf CardKaishaId = "0" Then
                                '' 未登録かつVIPの場合
                                tabInitialRegister.SelectedIndex = 3
                            Else
                                '' 未登録の場合
                                tabInitialRegister.SelectedIndex = 4
                            End If
                        End If
                    Else
                        '' システム管理者情報を入力済みの場合
                        tabInitialRegister.SelectedIndex = 5
                    End If

                ' Any index outside 0 to 6 throws; the Catch only logs it, so the click has no
                ' visible effect.
                Case Else '＊念のため
                    Throw New Exception("未定義の画面コードが指定されました")

            End Select

        Catch ex As Exception
            ' The error goes to the log only, with method name, message and stack trace joined
            ' into one line; nothing is shown to the user.
            LogError("戻るボタン押下処理時に予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 次へボタン押下処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub tsbF8_Click(sender As Object, e As EventArgs) Handles tsbF8.Click
        ' Next validates the current page where it has input, then assigns the next page that
        ' still needs input. A failed check leaves SelectedIndex unchanged, so the user stays on
        ' the page that reported the problem.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            LogInfo("次へボタン押下")

            '' 課金顧客管理ステータス
            Dim kStat As Integer
            ' kStat is parsed only off page 0. On page 0 it keeps its default 0, which Case 0
            ' never reads, so an unparseable KokyakuKanriStatus cannot stop the licence ID step.
            If tabInitialRegister.SelectedIndex <> 0 Then
                kStat = CInt(IIf(String.IsNullOrEmpty(KokyakuKanriStatus), -1, KokyakuKanriStatus))
                LogInfo("顧客管理ステータス：" & kStat)
            End If

            Select Case tabInitialRegister.SelectedIndex

                ' IsValidPcLicenceIdTouroku alone decides whether the wizard may leave page 0; on
                ' False nothing changes.
                Case 0
                    '' 端末個別ライセンスＩＤ登録
                    If IsValidPcLicenceIdTouroku() Then
                        '' 端末個別ライセンスＩＤチェック結果が「判定可能」の場合
                        tabInitialRegister.SelectedIndex = 1
                    Else
                        '' ライセンスＩＤの判定結果が有効でない場合、以降の処理を行わない
                    End If

                ' From page 1, IsRegisteredKakinJyouhou True skips pages 2 to 4, and
                ' IsRegisteredKanrishaJyouhou then decides whether page 5 is skipped too. Example:
                ' True and True go straight to page 6.
                Case 1
                    '' 商品説明
                    If IsRegisteredKakinJyouhou Then
                        'STG_缶課金情報フラグが1：すでに登録済みの場合
                        If IsRegisteredKanrishaJyouhou Then
                            '' システム管理者情報・集約数設定登録済みの場合は、ご利用手続き準備完了へ
                            tabInitialRegister.SelectedIndex = 6
                        Else
                            '' 未登録の場合は、システム管理者情報登録へ
                            tabInitialRegister.SelectedIndex = 5
                        End If
                    Else
                        ''STG_缶課金情報フラグが0：会社情報へ
                        tabInitialRegister.SelectedIndex = 2
                    End If

                ' Example on page 2 once IsValidKaishaTouroku passes: IsRegisteredKakinJyouhou
                ' False with kStat 4 goes to page 5, skipping pages 3 and 4; with kStat -1 it goes
                ' to page 3. kStat is only tested when IsRegisteredKakinJyouhou is False.
                Case 2
                    '' 会社情報登録
                    If IsValidKaishaTouroku() Then
                        '' 入力チェックがすべて問題無い場合
                        If IsRegisteredKakinJyouhou Then
                            'STG_缶課金情報フラグが1：すでに登録済みの場合
                            If IsRegisteredKanrishaJyouhou Then
                                '' システム管理者情報・集約数設定登録済みの場合は、ご利用手続き準備完了へ
                                tabInitialRegister.SelectedIndex = 6
                            Else
                                '' 未登録の場合は、システム管理者情報登録へ
                                tabInitialRegister.SelectedIndex = 5
                            End If
                        ElseIf kStat = 4 Then
                            '' ご利用手続済みの場合は、システム管理者情報登録へ
                            tabInitialRegister.SelectedIndex = 5
                        Else
                            ''STG_缶課金情報フラグが0：支払情報説明へ
                            tabInitialRegister.SelectedIndex = 3
                        End If
                    Else
                        '' 入力チェックで問題がある場合は処理を中断する
                    End If

                ' Page 3 skips the card page when any of three holds: IsRegisteredKakinJyouhou
                ' True, kStat 4, or CardKaishaId "0". Example: False, -1 and "0" give page 5 when
                ' IsRegisteredKanrishaJyouhou is False, otherwise page 6; False, -1 and any other
                ' CardKaishaId give page 4.
                Case 3
                    '' 支払情報説明

                    If IsRegisteredKakinJyouhou OrElse kStat = 4 OrElse CardKaishaId = "0" Then
                        '' 課金情報登録済みの場合
                        ' ご利用手続済みの場合、この画面は入力対象でなく表示対象外とする
                        ' VIP時、この画面は入力対象でなく表示対象外とする
                        '' システム管理者情報・集約数設定登録済みの場合
                        If IsRegisteredKanrishaJyouhou Then
                            '' 登録済みの場合は、ご利用手続き準備完了へ
                            tabInitialRegister.SelectedIndex = 6
                        Else
                            '' 未登録の場合は、システム管理者情報登録へ
                            tabInitialRegister.SelectedIndex = 5
                        End If
                    Else
                        '' 未登録の場合は、カード情報登録へ
                        tabInitialRegister.SelectedIndex = 4
                    End If

                ' The card page reads neither kStat nor CardKaishaId; once IsValidCardInfoTouroku
                ' passes, only IsRegisteredKanrishaJyouhou chooses between pages 5 and 6.
                Case 4
                    '' カード情報登録
                    If IsValidCardInfoTouroku() Then
                        '' カード情報入力チェックがすべて問題無い場合
                        If IsRegisteredKanrishaJyouhou Then
                            '' システム管理者情報・集約数設定登録済みの場合は、ご利用手続き準備完了へ
                            tabInitialRegister.SelectedIndex = 6
                        Else
                            '' 未登録の場合は、システム管理者情報登録へ
                            tabInitialRegister.SelectedIndex = 5
                        End If

                    Else
                        '' 入力チェックで問題がある場合は処理を中断する
                    End If

                ' Page 5 always leads to page 6 once IsValidSystemKanrishaTouroku passes; no
                ' registration flag is read here.
                Case 5
                    '' システム管理者情報登録
                    '' システム管理者情報入力チェックがすべて問題無い場合
                    If IsValidSystemKanrishaTouroku() Then
                        '' ご利用手続き準備完了の画面へ遷移
                        tabInitialRegister.SelectedIndex = 6
                    Else
                        '' 入力チェックで問題がある場合は処理を中断する
                    End If

                ' On the last page Next does not change the page. DoRegist closes the dialog on
                ' success or on an exception, and leaves it open when a registration step returns
                ' False, so Next can be pressed again.
                Case 6
                    '' 完了ボタンの処理へ
                    DoRegist()

                ' Same guard as in tsbF7: the throw is logged by the Catch and nothing changes.
                Case Else '＊念のため
                    Throw New Exception("未定義の画面コードが指定されました")

            End Select

        Catch ex As Exception
            LogError("次へボタン押下処理時に予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 登録処理（完了ボタン押下処理）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DoRegist()
        ' Registration runs in two stages, database then licence file, and each is skipped when
        ' its flag is already True. A stage that returns False exits without closing, so pressing
        ' Next on page 6 again repeats only the unfinished stage.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            LogInfo("完了ボタン押下")

            ''各種情報未登録の場合
            If Not (IsRegisteredKakinJyouhou AndAlso IsRegisteredKanrishaJyouhou AndAlso IsRegisteredPcKanriJyouhou) Then

                ' RegistAllDataUnified runs when any one of the three flags is False, and success
                ' sets all three together. Without that, a retry after a licence file failure
                ' would call RegistAllDataUnified again.
                If Not RegistAllDataUnified() Then
                    LogError("ＤＢ登録：失敗")
                    Exit Sub
                End If

                LogInfo("ＤＢ登録：成功")
                IsRegisteredKakinJyouhou = True
                IsRegisteredKanrishaJyouhou = True
                IsRegisteredPcKanriJyouhou = True
            End If

            ' IsRegisteredLicenceFile has to be True before Close below, because
            ' InitialRegister_FormClosing reads it; while False, that handler treats the close as
            ' unfinished and may ask for confirmation or set ExitStatus to Aborted.
            If Not IsRegisteredLicenceFile Then
                If Not MakeLicencdFile() Then
                    LogError("ライセンスファイル作成：失敗")
                    Exit Sub
                Else
                    LogInfo("ライセンスファイル作成：成功")
                    IsRegisteredLicenceFile = True
                End If
            End If

            ' outParams returns the result to the caller. PcLicenceId is the same in both
            ' branches; only ExitStatus differs, telling the caller whether chkContinue asked for
            ' another registration.
            If Not chkContinue.Checked Then
                '' 終了する場合
                outParams("ExitStatus") = IRStat.Successed
                outParams("PcLicenceId") = PcLicenceId
            Else
                '' 「引き続き追加機器の登録を行う」をチェックした場合
                '' 端末管理情報の端末コードがインクリメントされたタイミングでこのツールを呼び出す（WC02_端末管理情報登録処理参照）
                outParams("ExitStatus") = IRStat.SuccessedAndContinue
                outParams("PcLicenceId") = PcLicenceId
            End If

            ' DialogResult is set to OK before the message and Close, so the caller gets OK;
            ' FormClosing then only logs, because IsRegisteredLicenceFile is already True.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            LogInfo("初期登録正常完了")
            messageTitle("UTL_I20002", "初期登録")
            Close()

        Catch ex As Exception
            ' An exception in either stage or in the closing steps reports Failed with an empty
            ' PcLicenceId. If IsRegisteredLicenceFile is still False, the Close below runs
            ' FormClosing, which may show its confirmation and replace ExitStatus with Aborted, or
            ' cancel the close.
            LogError("初期登録異常終了：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            messageTitle("UTL_E20003", "初期登録")
            outParams("ExitStatus") = IRStat.Failed
            outParams("PcLicenceId") = String.Empty
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Close()
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 初期登録フォームの正常終了確認（まだライセンスの登録が終わっていない場合）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialRegister_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' What a close means depends only on IsRegisteredLicenceFile: once True, every close
        ' counts as finished and outParams keeps the values DoRegist wrote. While False,
        ' IsNeedExitConfirmation chooses between asking the user and aborting without a prompt.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            If Not IsRegisteredLicenceFile Then
                '' ライセンスファイルが登録済みでなくユーザーの確認が必要な場合
                If IsNeedExitConfirmation Then
                    '' 商品説明以降を閉じる時
                    '' 未登録の状態で終了する前にユーザーに終了確認する
                    Select Case messageTitle("UTL_Q20001", "初期登録")
                        ' OK and Yes both confirm the abort; Cancel and No set e.Cancel so the
                        ' form stays open on its current page. A result outside these four matches
                        ' neither case, so the form closes without this handler setting outParams.
                        Case System.Windows.Forms.DialogResult.OK, System.Windows.Forms.DialogResult.Yes
                            '' OK選択時
                            '' 中断終了
                            outParams("ExitStatus") = IRStat.Aborted
                            outParams("PcLicenceId") = String.Empty
                            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                            LogInfo("登録未完了のまま終了")

                        Case System.Windows.Forms.DialogResult.Cancel, System.Windows.Forms.DialogResult.No
                            '' Cancel選択時
                            '' 終了せず再度入力を行う
                            e.Cancel = True
                            LogInfo("終了をキャンセル")
                    End Select
                Else
                    '' 商品説明のみを表示している時
                    '' 確認無しで中断終了する
                    outParams("ExitStatus") = IRStat.Aborted
                    outParams("PcLicenceId") = String.Empty
                    Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                    LogInfo("登録未完了のまま確認無しで終了")
                End If
            Else
                '' ライセンスファイル登録済みの場合
                LogInfo("登録完了正常終了")
            End If
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)

        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
            ' Finally runs even when e.Cancel was set, so this end message is logged on every
            ' close attempt, including cancelled ones.
            LogInfo(Me.[GetType]().Namespace + "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 画面遷移時イベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub tabInitialRegister_Selected(sender As Object, e As EventArgs) Handles tabInitialRegister.Selected
        ' Page setup is kept in this handler of the tab control's Selected event rather than in
        ' tsbF7 and tsbF8. Each case sets the window title and NowScreenId, then SetButtonStatus,
        ' then the page's Display routine where there is one.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            Select Case tabInitialRegister.SelectedIndex

                ' Page 0 is the only page that passes False as the first SetButtonStatus argument;
                ' pages 1 to 6 all pass True, True. This matches tsbF7, which does nothing on page
                ' 0.
                Case 0
                    '' 端末個別ライセンスＩＤ登録画面へ遷移
                    Text = TITLE_PcLicenceIdTouroku
                    NowScreenId = SID_PcLicenceIdTouroku

                    'ボタン有効無効設定
                    SetButtonStatus(False, True)

                    ' 端末個別ライセンスＩＤ登録のコントロール制御
                    DisplayPcLicenceIdTouroku()

                    LogInfo("端末個別ライセンスＩＤ登録画面へ遷移")

                Case 1
                    '' 商品説明画面へ遷移
                    Text = TITLE_ShohinSetsumei
                    NowScreenId = SID_ShohinSetsumei

                    'ボタン有効無効設定
                    SetButtonStatus(True, True)

                    ' 商品説明のコントロール制御
                    DisplayShohinSetsumei()

                    LogInfo("商品説明画面へ遷移")

                Case 2
                    '' 会社情報登録
                    Text = TITLE_KaishaTouroku
                    NowScreenId = SID_KaishaTouroku

                    'ボタン有効無効設定
                    SetButtonStatus(True, True)

                    ' 課金情報登録 (会社情報) のコントロール制御
                    DisplayKaishaJyouhouTouroku()

                    LogInfo("課金情報登録 (会社情報) 画面へ遷移")

                Case 3
                    '' 支払情報説明
                    Text = TITLE_ShiharaiJyouhouSetsumei
                    NowScreenId = SID_ShiharaiJyouhouSetsumei

                    'ボタン有効無効設定
                    SetButtonStatus(True, True)

                    ' 課金情報登録 (支払情報説明) のコントロール制御
                    DisplayShiharaiSetsumei()

                    LogInfo("課金情報登録 (支払情報：説明) 画面へ遷移")

                Case 4
                    '' カード情報登録
                    Text = TITLE_CardJyouhouTouroku
                    NowScreenId = SID_CardJyouhouTouroku

                    'ボタン有効無効設定
                    SetButtonStatus(True, True)

                    ' 課金情報登録 (カード情報入力) のコントロール制御

                    LogInfo("課金情報登録 (支払情報：カード情報入力) 画面へ遷移")

                Case 5
                    '' システム管理者情報登録
                    Text = TITLE_SystemKanrishaTouroku
                    NowScreenId = SID_SystemKanrishaTouroku

                    'ボタン有効無効設定
                    SetButtonStatus(True, True)

                    ' システム管理者情報登録のコントロール制御

                    LogInfo("システム管理者情報登録画面へ遷移")

                Case 6
                    '' ご利用手続き準備完了画面へ遷移
                    Text = TITLE_RiyouTetsuzukiShuuryou
                    NowScreenId = SID_RiyouTetsuzukiShuuryou

                    'ボタン有効無効設定
                    SetButtonStatus(True, True)

                    DisplayRiyouTetsudukiShuuryouSetsumei()
                    LogInfo("ご利用手続き準備完了画面へ遷移")

                ' Any index outside 0 to 6 gets the fixed title 初期登録 and SID_Dummy.
                ' SetButtonStatus is not called, so the buttons keep the state the previous page
                ' set.
                Case Else
                    '' デバッグ用ダミー画面へ遷移
                    Text = "初期登録"
                    NowScreenId = SID_Dummy

                    LogInfo("ダミー画面へ遷移")

            End Select

        Catch ex As Exception
            LogError("画面遷移イベント時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 会社情報登録済みである選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub optPrepared_CheckedChanged(sender As Object, e As EventArgs) Handles optPrepared.CheckedChanged
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' The customer code box is usable only while this option is chosen;
            ' optNotPrepared_CheckedChanged disables it again.
            txtEuKokyakuCd.Enabled = True
            LogInfo("会社情報登録：「準備済みである」を選択")

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 会社情報登録未登録である選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub optNotPrepared_CheckedChanged(sender As Object, e As EventArgs) Handles optNotPrepared.CheckedChanged
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' Disabling alone would keep an earlier entry in txtEuKokyakuCd, so the box is also
            ' cleared and no old code stays behind.
            txtEuKokyakuCd.Enabled = False
            txtEuKokyakuCd.Clear()
            LogInfo("会社情報登録：「準備されていない」を選択")

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 住所検索ボタンクリック処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnSearchAddress_Click(sender As Object, e As EventArgs) Handles btnSearchAddress.Click
        ' args and results are declared before Try, so they exist for the whole method. results is
        ' the Hashtable passed in args(2), from which the keys addressKanji and addressKana are
        ' read after the search.
        Dim args(2) As Object
        Dim results As New Hashtable
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            LogInfo("住所検索ボタン押下")
            Dim ds As Object

            ' MaskCompleted is False while any required mask position is still empty, so a partly
            ' typed postal code never reaches the search. The label text and 7 are passed as the
            ' warning's message arguments.
            If mtxtPostalCode.MaskCompleted = False Then
                '' 郵便番号マスクが７桁未満の時、エラー表示をしてフォーカスを戻す
                messageTitle("MNT_W00030", "初期登録", {lblIR0205.Text, "7"})
                mtxtPostalCode.Focus()
                Exit Sub
            End If

            args(0) = Nothing                                   ' 住所検索ツールをモーダルにするためのフォーム
            args(1) = New Object() {mtxtPostalCode.Text}        ' 郵便番号入力欄の値
            args(2) = results                                   ' 返却用ハッシュテーブル

            ' methodInvoker calls ExecAddressSearch on UTL2WC02.AddressSearch by name, with args
            ' as its argument list. The dialog result comes back as the return value, and the
            ' chosen address arrives through results.
            ds = DirectCast(methodInvoker("UTL2WC02.DLL", "UTL2WC02.AddressSearch", "ExecAddressSearch", args, Nothing), DialogResult)

            If ds Is Nothing Then
                Throw New Exception("住所検索エラー")
            End If

            If DirectCast(ds, DialogResult) = System.Windows.Forms.DialogResult.OK AndAlso
                Not String.IsNullOrEmpty(results.Item("addressKanji").ToString) AndAlso
                Not String.IsNullOrEmpty(results.Item("addressKana").ToString) Then
                '' はいボタンが押されたかつ住所コントロールのテキストボックス（漢字・カナ）に値がある場合
                txtAddress1Kanji.Text = results.Item("addressKanji").ToString
                txtAddress1Kana.Text = results.Item("addressKana").ToString
                txtAddress2Kanji.Clear()
                txtAddress2Kana.Clear()
                txtAddress1Kanji.Focus()
                LogInfo("住所確定")
            ElseIf DirectCast(ds, DialogResult) = Windows.Forms.DialogResult.OK AndAlso
                (String.IsNullOrEmpty(results.Item("addressKanji").ToString) OrElse
                 String.IsNullOrEmpty(results.Item("addressKana").ToString)) Then
                '' はいボタンが押されたかつ住所コントロールのテキストボックス（漢字・カナ）にどちらかに値がない場合
                txtAddress1Kanji.Clear()
                txtAddress1Kana.Clear()
                txtAddress2Kanji.Clear()
                txtAddress2Kana.Clear()
                mtxtPostalCode.Focus()
                mtxtPostalCode.SelectAll()
                LogInfo("住所未確定")
            ElseIf DirectCast(ds, DialogResult) = Windows.Forms.DialogResult.Cancel Then
                LogInfo("住所検索キャンセル")
            End If

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 会社名（漢字）テキストボックスにフォーカス
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtKaishameiKanji_Enter(sender As Object, e As EventArgs) Handles txtKaishameiKanji.Enter
        '' 読み取得（漢字から変換）の有効化
        YomiKaishameiKanji.Enabled = True
    End Sub

    ''' <summary>
    ''' 会社名（漢字）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtKaishameiKanji_Leave(sender As Object, e As EventArgs) Handles txtKaishameiKanji.Leave
        '' 読み取得（漢字から変換）の無効化
        YomiKaishameiKanji.Enabled = False
    End Sub

    ''' <summary>
    ''' 会社名（カナ）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtKaishameiKana_Leave(sender As Object, e As EventArgs) Handles txtKaishameiKana.Leave

    End Sub

    ''' <summary>
    ''' 代表者名（漢字）テキストボックスにフォーカス
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtDaihyouShimeiKanji_Enter(sender As Object, e As EventArgs) Handles txtDaihyouShimeiKanji.Enter
        '' 代表者名読み取得（漢字から変換）の有効化
        YomiDaihyouShimei.Enabled = True
    End Sub

    ''' <summary>
    ''' 代表者名（漢字）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtDaihyouShimeiKanji_Leave(sender As Object, e As EventArgs) Handles txtDaihyouShimeiKanji.Leave
        '' 代表者名読み取得（漢字から変換）の無効化
        YomiDaihyouShimei.Enabled = False
    End Sub

    ''' <summary>
    ''' 代表者名（カナ）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtDaihyouShimeiKana_Leave(sender As Object, e As EventArgs) Handles txtDaihyouShimeiKana.Leave

    End Sub

    ''' <summary>
    ''' 住所１（漢字）テキストボックスにフォーカス
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtAddress1Kanji_Enter(sender As Object, e As EventArgs) Handles txtAddress1Kanji.Enter
        '' 住所１読み取得（漢字から変換）の有効化
        YomiAddress1Kanji.Enabled = True
    End Sub

    ''' <summary>
    ''' 住所１（漢字）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtAddress1Kanji_Leave(sender As Object, e As EventArgs) Handles txtAddress1Kanji.Leave
        '' 住所１読み取得（漢字から変換）の無効化
        YomiAddress1Kanji.Enabled = False
    End Sub

    ''' <summary>
    ''' 住所１（カナ）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtAddress1Kana_Leave(sender As Object, e As EventArgs) Handles txtAddress1Kana.Leave

    End Sub

    ''' <summary>
    ''' 住所２（漢字）テキストボックスにフォーカス
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtAddress2Kanji_Enter(sender As Object, e As EventArgs) Handles txtAddress2Kanji.Enter
        '' 住所２読み取得（漢字から変換）の有効化
        YomiAddress2Kanji.Enabled = True
    End Sub

    ''' <summary>
    ''' 住所２（漢字）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtAddress2Kanji_Leave(sender As Object, e As EventArgs) Handles txtAddress2Kanji.Leave
        '' 住所２読み取得（漢字から変換）の無効化
        YomiAddress2Kanji.Enabled = False
    End Sub

    ''' <summary>
    ''' 住所２（カナ）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtAddress2Kana_Leave(sender As Object, e As EventArgs) Handles txtAddress2Kana.Leave

    End Sub

    ''' <summary>
    ''' カード会社リストボックスの SelectedIndexChanged  イベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub lbxCreditCardCompanies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxCreditCardCompanies.SelectedIndexChanged
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' CardKaishaId is shared with tsbF7 and tsbF8. When it is "0", Next from page 3 skips
            ' the card page, and Back from page 5 (and from page 6 when
            ' IsRegisteredKanrishaJyouhou is True) returns to page 3 instead of 4, unless billing
            ' is registered or kStat is 4.
            CardKaishaId = CStr(lbxCreditCardCompanies.SelectedValue)
            LogInfo("カード会社選択：" & CardKaishaId)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' カード番号の TextChange イベントハンドラ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtCardNumber_TextChanged(sender As Object, e As EventArgs) Handles txtCardNumber4.TextChanged, txtCardNumber3.TextChanged, txtCardNumber2.TextChanged, txtCardNumber1.TextChanged
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")

            ' All four card number boxes share this handler. When the changed box holds exactly 4
            ' characters, ProcessTabKey(True) moves focus forward in tab order; for example,
            ' typing 1234 moves to the next control. Lengths of 3 or 5 do not move focus.
            If DirectCast(sender, TextBox).Text.Length = 4 Then
                ProcessTabKey(True)
            End If
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' システム管理者_ユーザＩＤ存在チェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnUserIdCheck_Click(sender As Object, e As EventArgs) Handles btnUserIdCheck.Click
        Dim errMsg As String = String.Empty
        ' The checks run in order: empty ID, then the Validator.isUserId format. Each failure
        ' shows its own message, selects the text for retyping and returns before CanUseUserId is
        ' called.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            '' 入力チェック
            If txtUserId.Text = String.Empty Then
                messageTitle("MNT_W00008", "初期登録", {"検索したい" & lblIR0501.Text})
                txtUserId.Focus()
                txtUserId.SelectAll()
                Exit Sub
            ElseIf Not Validator.isUserId(txtUserId.Text) Then
                messageTitle("UTL_E20014", "初期登録", {lblIR0501.Text})
                txtUserId.Focus()
                txtUserId.SelectAll()
                Exit Sub
            End If

            '' ユーザＩＤ存在チェック実行
            '' ・ＰＣ管理マスタ又は更新Ｔにユーザ登録されているかチェック
            CanUseUserId(txtUserId.Text, True, True)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' カード名義テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtCardMeigi_Leave(sender As Object, e As EventArgs) Handles txtCardMeigi.Leave
        '' 大文字に変換し無変換な効果をキャンセル
        txtCardMeigi.Text = txtCardMeigi.Text.ToUpper
    End Sub

    ''' <summary>
    ''' システム管理者_氏名（漢字）テキストボックスにフォーカス
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtShimeiKanji_Enter(sender As Object, e As EventArgs) Handles txtShimeiKanji.Enter
        '' 読み取得（漢字から変換）の有効化
        YomiShimeiKanji.Enabled = True
    End Sub

    ''' <summary>
    ''' システム管理者_氏名（漢字）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtShimeiKanji_Leave(sender As Object, e As EventArgs) Handles txtShimeiKanji.Leave

    End Sub

    ''' <summary>
    ''' システム管理者_氏名（カナ）テキストボックスにフォーカスを外す
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtShimeiKana_Leave(sender As Object, e As EventArgs) Handles txtShimeiKana.Leave

    End Sub

    ''' <summary>
    ''' システム管理者_氏名（カナ）テキストボックステキスト変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub txtShimeiKana_TextChanged(sender As Object, e As EventArgs) Handles txtShimeiKana.TextChanged

    End Sub

    ''' <summary>
    ''' 色変更処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetColor()
        '' フォーム
        Me.BackColor = ColorIds.CLR_Frm1_All_Back
        Me.ForeColor = ColorIds.CLR_Frm1_All_Fore

        '' タブコントロール
        tabInitialRegister.BackColor = ColorIds.CLR_Tab1_All_Back
        tabInitialRegister.ForeColor = ColorIds.CLR_Tab1_All_Fore

        '' 全てのタブページ
        tbpPcLicenceIdTouroku.BackColor = ColorIds.CLR_Tab1_All_Back
        ' Every tab page, tbpDummy included, and both panels use the tab colours; btnSearchAddress
        ' and btnUserIdCheck use the button colours, and lbxCreditCardCompanies uses the list
        ' colours.
        tbpPcLicenceIdTouroku.ForeColor = ColorIds.CLR_Tab1_All_Fore
        tbpShohinSetsumei.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpShohinSetsumei.ForeColor = ColorIds.CLR_Tab1_All_Fore
        tbpKaishaTouroku.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpKaishaTouroku.ForeColor = ColorIds.CLR_Tab1_All_Fore
        pnlEUDataPreparation.BackColor = ColorIds.CLR_Tab1_All_Back
        pnlEUDataPreparation.ForeColor = ColorIds.CLR_Tab1_All_Fore
        pnlAOSupportMailAddress.BackColor = ColorIds.CLR_Tab1_All_Back
        pnlAOSupportMailAddress.ForeColor = ColorIds.CLR_Tab1_All_Fore
        btnSearchAddress.BackColor = ColorIds.CLR_Btn1_All_Back
        btnSearchAddress.ForeColor = ColorIds.CLR_Btn1_All_Fore
        tbpShiharaiJyouhouSetsumei.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpShiharaiJyouhouSetsumei.ForeColor = ColorIds.CLR_Tab1_All_Fore
        lbxCreditCardCompanies.BackColor = ColorIds.CLR_List1_All_Back
        lbxCreditCardCompanies.ForeColor = ColorIds.CLR_List1_All_Fore
        tbpCardJyouhouTouroku.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpCardJyouhouTouroku.ForeColor = ColorIds.CLR_Tab1_All_Fore
        tbpSystemKanrishaTouroku.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpSystemKanrishaTouroku.ForeColor = ColorIds.CLR_Tab1_All_Fore
        btnUserIdCheck.BackColor = ColorIds.CLR_Btn1_All_Back
        btnUserIdCheck.ForeColor = ColorIds.CLR_Btn1_All_Fore
        tbpRiyouTetsuzukiShuuryou.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpRiyouTetsuzukiShuuryou.ForeColor = ColorIds.CLR_Tab1_All_Fore
        tbpDummy.BackColor = ColorIds.CLR_Tab1_All_Back
        tbpDummy.ForeColor = ColorIds.CLR_Tab1_All_Fore

    End Sub

    ''' <summary>
    ''' 製品共通データの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCommonData()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            ' The Shouhinmei config value becomes AppName; a missing or empty value falls back to
            ' CS_APP_NAME. getConfigStr is called twice, once to test the value and once to assign
            ' it.
            If Not String.IsNullOrEmpty(getConfigStr("Shouhinmei")) Then
                AppName = getConfigStr("Shouhinmei")
            Else
                AppName = CS_APP_NAME
            End If
            '' 「初期登録」タイトル常時表示
            Text = "初期登録"
            tsBar.ShowItemToolTips = False
            ' SetColor runs after the title and toolbar settings. Because it sits inside this Try,
            ' an exception in it is logged rather than passed to the caller.
            SetColor()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 端末個別ライセンスＩＤ登録タブの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeTabPcLicenceIdTouroku()
        '' 端末個別ライセンスＩＤ入力欄のクリア
        txtPcLicenceId.Clear()
        txtPcLicenceId.Focus()

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            ''●通信なしで収集できる環境情報の取得 ----------

            '' OS 情報
            Using stingCom As New StartingCommunicator
                ' The Using block disposes the StartingCommunicator even if a Get call throws.
                ' Each Get call reports failure as False, which is only logged as a warning, so
                ' the next call still runs and the page still opens.
                If Not stingCom.GetOsInformation(OsInfo) Then
                    LogWarn("OS 情報取得失敗")
                End If

                '' .NET Framework 情報
                If Not stingCom.GetDotNetFrameworkInformation(DotNetInfo) Then
                    LogWarn(".NET Framework 情報取得失敗")
                End If

                '' DRANOLIX 情報
                If Not stingCom.GetDranolixVersionInformation(DranolixInfo) Then
                    LogWarn(("DRANOLIX 情報取得失敗"))
                End If

            End Using

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 商品説明タブの初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeShohinSetsumei()
        ' Only txtShohinSetsumei is cleared; any exception is logged and not passed to the caller.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：開始")
            '' 商品説明入力欄のクリア
            txtShohinSetsumei.Clear()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod.Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name & "：終了")
        End Try
    End Sub

#End Region

End Class
