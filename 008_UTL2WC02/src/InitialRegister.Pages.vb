' Handles the pages of the InitialRegister wizard dialog: it resets each page's controls, fills
' pages with stored text and data, switches the F7/F8 buttons, and checks the terminal licence ID
' that starts the whole flow. IsValidPcLicenceIdTouroku does the checking. It normalises the
' entered ID, reads terminal and customer status, customer type, group, customer code and
' registration flags from the database, and stores them in fields of the dialog.
' GetSetsumeiMessages loads three explanation texts into fields, chosen by the strict customer
' type that the validation stored. The Display methods later read these fields, so they rely on
' validation having succeeded first. Most failures are logged and swallowed, but a failed
' card-company load or an unusable customer status closes the dialog with Abort.
Partial Public Class InitialRegister
    Inherits SuperDialog


#Region "初期表示時に入力が必要な情報"
    '課金情報が登録され済みあるかのフラグ (登録済み = True)

    '管理者情報が登録され済みあるかのフラグ (登録済み = True)

    '新規端末管理情報が登録され済みあるかのフラグ (登録済み = True)
#End Region


    '【初期表示時】移動前に確認メッセージを表示する必要があるか否かのフラグ

    'ハッシュＩＤ

    '端末個別ライセンスＩＤ (有効なライセンスＩＤかつ未使用)

    '端末管理ステータス (0:未承認かつライセンスＩＤ未使用 1:承認済かつライセンスＩＤ使用済)

    '顧客管理ステータス (2:正常に契約情報が紐づけられている顧客 3:数字の初期登録 4:DL販売)

    '厳密な顧客種別 (AO/EU/DS 顧客番号最後から2つ目からの2文字)

    '顧客種別 (AO/EU)

    'グループＩＤ

    '顧客コード

    '会社入力用 読み仮名変換処理用クラス

    'システム管理者入力用 漢字氏名読み仮名変換クラス

    '商品説明：承認説明文言

    '商品説明：支払説明文言

    '商品説明：利用手続き文言




#Region "顧客種別ごとの各部共通処理"
    ''' <summary>
    ''' 会社情報登録画面の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeTabKaishaTouroku()

        ' Every exception in this initializer is logged and swallowed, so the caller is not told
        ' if the page was only partly reset.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '会社情報入力用 読み仮名変換処理用クラス初期化
            YomiKaishameiKanji = New ImeComposition.ImeYomiConversion(txtKaishameiKanji, txtKaishameiKana)
            ' Each ImeYomiConversion is built from a kanji text box and its kana text box, one per
            ' name or address pair; a new instance replaces the field's previous one on every
            ' call.
            YomiAddress1Kanji = New ImeComposition.ImeYomiConversion(txtAddress1Kanji, txtAddress1Kana)
            YomiAddress2Kanji = New ImeComposition.ImeYomiConversion(txtAddress2Kanji, txtAddress2Kana)
            YomiDaihyouShimei = New ImeComposition.ImeYomiConversion(txtDaihyouShimeiKanji, txtDaihyouShimeiKana)

            ' All company fields start empty, including the EU customer code that
            ' DisplayKaishaJyouhouTouroku may later fill for download-sale customers.
            txtKaishameiKanji.Clear()
            txtKaishameiKana.Clear()
            txtDaihyouShimeiKanji.Clear()
            txtDaihyouShimeiKana.Clear()
            mtxtPostalCode.Clear()
            txtAddress1Kanji.Clear()
            txtAddress2Kanji.Clear()
            txtAddress1Kana.Clear()
            txtAddress2Kana.Clear()
            txtTelNumber.Clear()
            txtFaxNumber.Clear()
            txtSupportMailAddress.Clear()
            txtEuKokyakuCd.Clear()

            ' Defaults to "not prepared"; for download-sale customers DisplayKaishaJyouhouTouroku
            ' recomputes both option buttons from the stored customer code.
            optPrepared.Checked = False
            optNotPrepared.Checked = True
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' 支払い説明情報登録画面の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeShiharaiSetsumei()

        Dim kaishaDt As New DataTable

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' GetCreditCardKaisha fills kaishaDt through its argument; a False return is turned
            ' into an exception so that the Catch below ends the dialog rather than showing an
            ' empty list.
            If Not GetCreditCardKaisha(kaishaDt) Then
                Throw New Exception("支払方法一覧取得失敗")
            End If

            ' ValueMember and DisplayMember are set before DataSource, so the list shows
            ' card_kaishamei while SelectedValue yields card_kaisha_id.
            lbxCreditCardCompanies.SelectionMode = SelectionMode.One
            lbxCreditCardCompanies.ValueMember = "card_kaisha_id"
            lbxCreditCardCompanies.DisplayMember = "card_kaishamei"
            lbxCreditCardCompanies.DataSource = kaishaDt
            ' On a ListBox, setting SelectedIndex to 0 throws ArgumentOutOfRangeException when the
            ' table has no rows, which also leads to the abort path below.
            lbxCreditCardCompanies.SelectedIndex = 0

            txtShiharaiSetsumei.Clear()

        Catch ex As Exception
            LogError("クレジットカード会社情報取得エラー：予期しない例外エラーが発生しました。" &
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                     "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            ' Unlike the other initializers, a failure here ends the wizard: it shows MNT_E00001,
            ' skips the exit confirmation, reports IRStat.Failed with an empty licence ID, and
            ' closes with DialogResult.Abort.
            SuperForm.messageTitle("MNT_E00001", "初期登録")
            ' ダイアログを閉じる（中止:Abortの場合 初期登録フラグ False)
            Me.IsNeedExitConfirmation = False
            Me.outParams("ExitStatus") = IRStat.Failed
            Me.outParams("PcLicenceId") = String.Empty
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Me.Close()
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' クレジットカード情報入力画面の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeCardInfoTouroku()
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'カード有効期限（年）計算
            Dim startYear As Integer = Now.Year
            ' Adds eleven years, i = 0 to 10, inserted in order at positions 0 to 10: if Now.Year
            ' is Y, the list reads Y, Y+1 … Y+10.
            For i As Integer = 0 To 10
                cmbYuukouKigenYear.Items.Insert(i, startYear + i)
            Next
            ' Index 0 is the current year; the month combo is also set to its first entry, which
            ' needs it to hold at least one item.
            cmbYuukouKigenYear.SelectedIndex = 0

            'カード有効期限（月）初期化
            cmbYuukouKigenMonth.SelectedIndex = 0

            ' The card number is entered in four separate boxes; all four and the holder name
            ' start empty.
            txtCardNumber1.Clear()
            txtCardNumber2.Clear()
            txtCardNumber3.Clear()
            txtCardNumber4.Clear()
            txtCardMeigi.Clear()
            txtCardMeigi.Clear()
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' システム管理者情報登録画面の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeSystemAdministratorTouroku()

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'カナ変換処理用クラス初期化
            YomiShimeiKanji = New ImeComposition.ImeYomiConversion(txtShimeiKanji, txtShimeiKana)

            txtUserId.Clear()
            txtShimeiKanji.Clear()
            txtShimeiKana.Clear()
            txtPassword.Clear()
            txtPasswordCheck.Clear()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' 利用手続き終了画面の初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeRiyoutetsuzukiSyuuryou()

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' The completion text is cleared here and filled later by
            ' DisplayRiyouTetsudukiShuuryouSetsumei; the continue box starts checked.
            txtTourokuKanryouMongon.Clear()
            chkContinue.Checked = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' ボタンの表示・使用可否制御
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetButtonStatus(ByVal prevStatus As Boolean, ByVal nextStatus As Boolean)

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' Each flag sets Visible and Enabled together, so F7 (back) and F8 (next) are never
            ' shown while disabled or hidden while enabled.
            tsbF7.Visible = prevStatus
            tsbF7.Enabled = prevStatus
            tsbF8.Visible = nextStatus
            tsbF8.Enabled = nextStatus

            ' Tab index 6 is taken as the last page, where F8 reads "完了" instead of "次へ"; the
            ' index is read when this runs, so call it after switching tabs.
            If tabInitialRegister.SelectedIndex = 6 Then
                tsbF8.Text = "完了"
            Else
                tsbF8.Text = "次へ"
            End If

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub
#End Region


#Region "顧客種別ごとに異なる処理"
#Region "画面初期表示時処理"
    ''' <summary>
    ''' 端末個別ライセンス登録画面表示時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayPcLicenceIdTouroku()

        ' Only moves the focus to the licence ID box so the user can type straight away.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' 端末個別ライセンスＩＤ（テキストボックス）にフォーカスをセット
            txtPcLicenceId.Focus()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' 顧客種別ごとの各画面に表示する説明文言を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSetsumeiMessages() As Boolean

        Dim messageId As String = String.Empty
        Dim messageContents As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' The strict customer type picks the message ID passed to all three lookups: AO →
            ' "001", EU → "002", DS → "003"; any other value throws and the function returns
            ' False.
            Select Case KokyakuTypeStrictly
                Case CS_KOKYAKU_TYPE_AO
                    messageId = "001"
                Case CS_KOKYAKU_TYPE_EU
                    messageId = "002"
                Case CS_KOKYAKU_TYPE_DS
                    messageId = "003"
                Case Else
                    Throw New Exception("未知の顧客種別")
            End Select

            '商品説明：承認説明文言を取得
            If Not GetSetsumeiMongon("UTL2WC0202", messageId, messageContents) OrElse String.IsNullOrEmpty(messageContents) Then
                ' The approval and payment texts fail both when the lookup returns False and when
                ' the returned text is Nothing or empty.
                Throw New Exception("商品説明画面用文言取得：失敗")
            Else
                MessageShouninSetsumei = messageContents
            End If

            '商品説明：支払方法文言を取得
            If Not GetSetsumeiMongon("UTL2WC0204", messageId, messageContents) OrElse String.IsNullOrEmpty(messageContents) Then
                Throw New Exception("支払説明画面用文言取得：失敗")
            Else
                MessageShiharaiSetsumei = messageContents
            End If

            '商品説明：利用手続き準備完了文言を取得
            If Not GetSetsumeiMongon("UTL2WC0207", messageId, messageContents) Then
                ' Unlike the two lookups above, an empty completion text is accepted; only a False
                ' return from GetSetsumeiMongon throws here.
                Throw New Exception("利用手続き準備完了画面用文言取得：失敗")
            Else
                MessageRiyouTetsudukiShuuryou = messageContents
            End If

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            ' Any failure returns False; the final Return True is reached only when all three
            ' texts were stored.
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function


    ''' <summary>
    ''' 商品説明情報登録画面用説明文言の表示（AO/EU）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayShohinSetsumei()

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' formatCrLf converts the stored text before display; Select(0, 0) leaves the caret at
            ' the start with nothing selected.
            Me.txtShohinSetsumei.Text = formatCrLf(MessageShouninSetsumei)
            txtShohinSetsumei.Select(0, 0)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub

    ''' <summary>
    ''' 会社情報登録画面の表示時処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayKaishaJyouhouTouroku()

        Dim kaishaRow As DataRow = Nothing

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'DL販売のユーザーか否かを判定（DL販売なら会社情報をinsert済なので取得して初期値として画面に設定）
            If Me.KokyakuKanriStatus = KKStat.DownloadSale Then
                ' Download-sale customers already have company data stored under PcLicenceId, the
                ' value set by IsValidPcLicenceIdTouroku. If the fetch fails, Exit Sub skips the
                ' panel setup and focus below, though Finally still logs the end.
                If Not GetKaishaInfo(PcLicenceId, kaishaRow) Then
                    LogError("登録済み会社情報取得失敗 (DL販売)")
                    Exit Sub
                End If
                ' A Nothing row means nothing is stored, and the text boxes keep whatever they
                ' held before.
                If Not kaishaRow Is Nothing Then
                    Me.txtKaishameiKanji.Text = kaishaRow("kaishamei_kanji").ToString.Trim
                    Me.txtKaishameiKana.Text = kaishaRow("kaishamei_kana").ToString.Trim
                    Me.txtDaihyouShimeiKanji.Text = kaishaRow("daihyou_shimei_kanji").ToString.Trim
                    Me.txtDaihyouShimeiKana.Text = kaishaRow("daihyou_shimei_kana").ToString.Trim
                    Me.mtxtPostalCode.Text = kaishaRow("postal_code").ToString.Trim
                    Me.txtAddress1Kanji.Text = kaishaRow("address_1_kanji").ToString.Trim
                    Me.txtAddress2Kanji.Text = kaishaRow("address_2_kanji").ToString.Trim
                    Me.txtAddress1Kana.Text = kaishaRow("address_1_kana").ToString.Trim
                    Me.txtAddress2Kana.Text = kaishaRow("address_2_kana").ToString.Trim
                    Me.txtTelNumber.Text = kaishaRow("tel_number").ToString.Trim
                    Me.txtFaxNumber.Text = kaishaRow("fax_number").ToString.Trim
                    Me.txtSupportMailAddress.Text = kaishaRow("support_mail_address").ToString.Trim
                    Me.txtEuKokyakuCd.Text = kaishaRow("kokyaku_cd").ToString.Trim

                    ' "Prepared" is chosen only when the trimmed customer code is non-empty, e.g.
                    ' kokyaku_cd "  " trims to "" → optPrepared False, optNotPrepared True.
                    Me.optPrepared.Checked = CBool(IIf(Me.txtEuKokyakuCd.Text.Equals(String.Empty), False, True))

                    Me.optNotPrepared.Checked = Not Me.optPrepared.Checked
                    Me.LogInfo("登録済み会社情報を取得し初期値として画面に表示 (DL販売)")
                End If
            End If

            ' AO shows only the support-mail panel, EU only the data-preparation panel, and DS
            ' neither; a value matching no Case leaves both panels as they were.
            Select Case Me.KokyakuTypeStrictly
                Case CS_KOKYAKU_TYPE_AO
                    Me.pnlEUDataPreparation.Visible = False
                    Me.pnlEUDataPreparation.Enabled = False
                    Me.pnlAOSupportMailAddress.Visible = True
                    Me.pnlAOSupportMailAddress.Enabled = True
                Case CS_KOKYAKU_TYPE_EU
                    Me.pnlEUDataPreparation.Visible = True
                    Me.pnlEUDataPreparation.Enabled = True
                    Me.pnlAOSupportMailAddress.Visible = False
                    Me.pnlAOSupportMailAddress.Enabled = False
                Case CS_KOKYAKU_TYPE_DS
                    Me.pnlEUDataPreparation.Visible = False
                    Me.pnlEUDataPreparation.Enabled = False
                    Me.pnlAOSupportMailAddress.Visible = False
                    Me.pnlAOSupportMailAddress.Enabled = False
            End Select

            ' The focus goes to the company name whether or not stored values were loaded.
            txtKaishameiKanji.Focus()

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' 支払説明情報登録画面用説明文言の表示（AO/EU）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayShiharaiSetsumei()

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            Me.txtShiharaiSetsumei.Text = formatCrLf(MessageShiharaiSetsumei)
            txtShiharaiSetsumei.Select(0, 0)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
    End Sub


    ''' <summary>
    ''' 利用手続き終了画面用説明文言の表示（AO/EU）
    ''' </summary>
    ''' <remarks></remarks>
    Private Function DisplayRiyouTetsudukiShuuryouSetsumei() As Boolean

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' The text comes from MessageRiyouTetsudukiShuuryou, which GetSetsumeiMessages may
            ' have left as an empty string.
            Me.txtTourokuKanryouMongon.Text = formatCrLf(MessageRiyouTetsudukiShuuryou)
            txtTourokuKanryouMongon.Select(0, 0)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。" &
                "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            ' Unlike the other Display methods, this one reports failure by returning False.
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function
#End Region


#Region "入力時のチェック処理"
    ''' <summary>
    ''' 端末個別ライセンス情報の入力チェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValidPcLicenceIdTouroku() As Boolean

        ' A three-slot buffer shared by all lookups: single-value calls write slot 0 only, and the
        ' type/group call writes all three. Slot 0 is overwritten by each later step, so every
        ' result is copied into a field straight after its call.
        Dim outParam As String() = {String.Empty, String.Empty, String.Empty}

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '■データベースアクセス無しの検査

            '  1.未入力チェック
            If txtPcLicenceId.Text = String.Empty Then
                ' The empty check compares the raw text, so a blank-only entry passes here and is
                ' judged by CanUsePcLicenceId.
                SuperForm.messageTitle("UTL_E20010", "初期登録", New String() {"端末個別ライセンスＩＤ"})
                txtPcLicenceId.Focus()
                txtPcLicenceId.SelectAll()
                Return False
            End If

            '  2.入力された端末個別ライセンスＩＤの入力規則に従っているか確認
            If CanUsePcLicenceId(txtPcLicenceId.Text) Then
                ' The format check uses the untrimmed text, but the stored PcLicenceId is the
                ' trimmed text passed through ChgUsePcLicenceId, and all database lookups below
                ' use that converted value.
                LogInfo("端末個別ライセンスＩＤ：有効：" & txtPcLicenceId.Text)
                '     なおかつライセンスＩＤの文字列を置換
                PcLicenceId = ChgUsePcLicenceId(txtPcLicenceId.Text.Trim)   '前後の空白を除去
            Else
                ' This branch only logs before returning False; no message is shown from this
                ' method.
                LogError("端末個別ライセンスＩＤ：無効：" & txtPcLicenceId.Text)
                Return False
            End If

            '■データベースへのアクセス処理（端末個別ライセンスＩＤなどの正常性が確認された後）

            '  3.端末管理ステータス取得
            If GetPcKanriStatus(PcLicenceId, outParam(0)) Then
                ' Each step returns False at its first failure, so a later lookup runs only when
                ' every earlier check passed.
                LogInfo("端末管理ステータス取得：成功：" & outParam(0))
                Me.PcKanriStatus = outParam(0)
            Else
                LogError("端末管理ステータス取得：失敗")
                Return False
            End If

            '  4.一連の処理に必要な「端末管理ステータス」が初期登録処理を実行可能な(承認済かつライセンスＩＤ未使用)状態か確認
            If Me.IsValidPcKanriStatus(Me.PcKanriStatus) Then
                LogInfo("端末管理ステータス：有効：" & Me.PcKanriStatus)
            Else
                LogError("端末管理ステータス：無効：" & Me.PcKanriStatus)
                SuperForm.messageTitle("UTL_E20004", "初期登録")
                ' An unusable terminal status keeps the dialog open and reselects the ID for
                ' re-entry, unlike the customer-status failure below.
                Me.txtPcLicenceId.Focus()
                Me.txtPcLicenceId.SelectAll()
                Return False
            End If

            '  5.顧客管理ステータス取得
            If GetKokyakuKanriStatus(PcLicenceId, outParam(0)) Then
                LogInfo("顧客管理ステータス取得：成功：" & outParam(0))
                Me.KokyakuKanriStatus = outParam(0)
            Else
                LogError("顧客管理ステータス取得：失敗")
                Return False
            End If

            '  6.一連の処理に必要な「顧客管理ステータス」が初期登録を行える状況であるか確認
            If Me.IsValidKokyakuKanriStatus(Me.KokyakuKanriStatus) Then
                LogInfo("顧客管理ステータス：有効：" & Me.KokyakuKanriStatus)
            Else
                LogError("顧客管理ステータス：無効：" & Me.KokyakuKanriStatus)
                SuperForm.messageTitle("UTL_E20023", "初期登録")
                'ダイアログを閉じる（中止:Abortの場合 初期登録フラグ False)
                Me.IsNeedExitConfirmation = False
                ' An unusable customer status ends the wizard: IRStat.Aborted with an empty
                ' licence ID, no exit confirmation, and DialogResult.Abort.
                Me.outParams("ExitStatus") = IRStat.Aborted
                Me.outParams("PcLicenceId") = String.Empty
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Close()
                Return False
            End If

            '■データベースへのアクセス処理（一連の処理に必要な情報の正常性が確認された後）

            '  7.ハッシュIDを生成
            Me.HashId = StringUtil.chgSHAfromGUID()

            '  8.顧客種別とグループＩＤを取得
            '    0:ks.kokyaku_type_strictly,1:ks.kokyaku_type_loosely,2:ks.group_id
            If GetKokyakuTypeAndGroupId(PcLicenceId, outParam) Then
                LogInfo("顧客種別・グループＩＤ取得：成功：" & outParam(1) & ", " & outParam(2))
                ' KokyakuTypeStrictly must be stored before step 9, because GetSetsumeiMessages
                ' picks its message ID from it; the log line above prints only slots 1 and 2.
                Me.KokyakuTypeStrictly = outParam(0)
                Me.KokyakuType = outParam(1)
                Me.GroupId = outParam(2)
            Else
                LogError("顧客種別：グループＩＤ取得：失敗")
                Return False
            End If

            '  9.顧客種別ごとの各画面に表示する説明文言を取得
            If GetSetsumeiMessages() Then
                LogInfo("顧客種別ごとの各画面用説明表示文言取得：成功")
            Else
                LogInfo("顧客種別ごとの各画面用説明表示文言取得：失敗")
                SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"表示用説明文"})
                Return False
            End If

            ' 10.顧客種別が「EU」の場合課金情報が登録済みか未確認なので、ここで確認してしまう
            If CheckRegisteredKakinJyouhou(Me.KokyakuKanriStatus, Me.IsRegisteredKakinJyouhou) Then
                ' CheckRegisteredKakinJyouhou sets the flag through its second argument, judged
                ' from the customer status; the customer code is fetched only when billing is
                ' registered, and otherwise KokyakuCd is left unchanged.
                If Me.IsRegisteredKakinJyouhou Then
                    LogInfo("課金情報：登録済み" & IIf(KokyakuKanriStatus = KKStat.DownloadSale, " (DL販売)", String.Empty).ToString)

                    ' 11.課金情報ありの場合、初期値として表示する顧客コードを取得
                    If GetKokyakuCd(PcLicenceId, outParam(0)) Then
                        LogInfo("顧客コード取得：成功：" & outParam(0))
                        Me.KokyakuCd = outParam(0)
                    Else
                        LogError("顧客コード取得：失敗")
                        Return False
                    End If
                Else
                    LogInfo("課金情報：未登録")
                End If
            Else
                LogError("課金情報登録状態チェック：失敗")
                Return False
            End If

            ' 13.システム管理者情報が既に登録済みか確認
            If CheckRegisteredKanrishaJyouhou(PcLicenceId, Me.IsRegisteredKanrishaJyouhou) Then
                ' A True return only means the check ran; whether an administrator is registered
                ' is held in IsRegisteredKanrishaJyouhou, whatever this log line says.
                LogInfo("システム管理者情報：登録済み")
            Else
                LogError("システム管理者情報登録状態チェック：失敗")
                Return False
            End If

            ' 14.端末管理情報が既に登録済みか確認
            If CheckRegisteredPcKanriJyouhou(Me.PcKanriStatus, Me.IsRegisteredPcKanriJyouhou) Then
                ' As above, the registration state is in IsRegisteredPcKanriJyouhou, judged from
                ' the terminal status stored in step 3.
                LogInfo("端末管理情報：登録済み")
            Else
                LogError("端末管理情報登録状態チェック：失敗")
                Return False
            End If
            ' 以上により 15.各初期登録処理を行うかを確認 できる

        Catch ex As Exception
            LogError("端末個別ライセンスＩＤ入力チェック時エラー：予期しない例外エラーが発生しました。" &
                     "【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name &
                     "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            ' Unexpected exceptions show UTL_E20021 and return False but leave the dialog open for
            ' another attempt.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"入力データの判別情報"})
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        ' Reached only when all steps passed; the licence ID, statuses, hash ID, customer type and
        ' group, texts and registration flags are then set for the later pages.
        Return True
    End Function


#End Region


#End Region


End Class
