' Validates the initial registration dialog's input and checks the state of its licence records.
' Each of the three IsValid...Touroku functions walks one section's controls in screen order. At
' the first bad field it shows a message, focuses that control and returns False. On success some
' of them copy normalized values, such as the card number, expiry, holder name and hashed
' password, into the dialog's properties. The status helpers turn numeric status strings into
' Boolean decisions, mapping empty to -1 and failing on non-numeric text, and the IsChanged
' functions reread current state, compare it with the stored values and abort the dialog when they
' differ.
Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text
Imports System.Reflection
Imports UTL2LO03.BKUTL1LibraryOL
Imports UTL2WC02.LicenceTeishiDialog
Imports UTL2WC02.LicenceTeishiDialogMobile

Partial Public Class InitialRegister
    Inherits SuperDialog

    ''' <summary>
    ''' 会社情報入力チェック
    ''' </summary>
    ''' <returns></returns>
    Private Function IsValidKaishaTouroku() As Boolean

        ' Every early Return False below still runs the Finally block, so the end-of-method debug
        ' log is written on every exit path.
        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '会社名(漢字)
            If Me.txtKaishameiKanji.Text = String.Empty Then
                ' Each required-field check shows the message with the field's label, moves focus
                ' to that control and stops, so the user is sent to the first problem in screen
                ' order.
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0201.Text)
                Me.txtKaishameiKanji.Focus()
                Return False
            End If

            '会社名(カナ)
            If Me.txtKaishameiKana.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0202.Text)
                Me.txtKaishameiKana.Focus()
                Return False
            End If
            ' Shift_JIS (code page 932) encodes half-width characters in one byte and full-width
            ' ones in two, so equal character and byte counts mean the field is all half-width.
            ' For example, half-width ｶﾌﾞ is 3 characters and 3 bytes and passes, while full-width
            ' カブ is 2 characters and 4 bytes and fails.
            If Me.txtKaishameiKana.TextLength <> System.Text.Encoding.GetEncoding(932).GetByteCount(Me.txtKaishameiKana.Text) Then
                ' The message takes the field label and the required character width as its
                ' parameters.
                Dim prm(2) As String
                prm(0) = Me.lblIR0202.Text
                prm(1) = "半角"
                SuperForm.messageTitle("MNT_W00011", "初期登録", prm)
                Me.txtKaishameiKana.Focus()
                Return False
            End If

            '代表者氏名(漢字)
            If Me.txtDaihyouShimeiKanji.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0203.Text)
                Me.txtDaihyouShimeiKanji.Focus()
                Return False
            End If

            '代表者氏名(カナ)
            If Me.txtDaihyouShimeiKana.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0204.Text)
                Me.txtDaihyouShimeiKana.Focus()
                Return False
            End If
            ' The same one-byte-per-character rule as the company kana name, applied to the
            ' representative's kana name.
            If Me.txtDaihyouShimeiKana.TextLength <> System.Text.Encoding.GetEncoding(932).GetByteCount(Me.txtDaihyouShimeiKana.Text) Then
                Dim prm(2) As String
                prm(0) = Me.lblIR0204.Text
                prm(1) = "半角"
                SuperForm.messageTitle("MNT_W00011", "初期登録", prm)
                Me.txtDaihyouShimeiKana.Focus()
                Return False
            End If

            '郵便番号
            If Not Me.mtxtPostalCode.MaskCompleted Then
                SuperForm.messageTitle("MNT_W00030", "初期登録", Me.lblIR0205.Text, "7")
                Me.mtxtPostalCode.Focus()
                Return False
            End If

            '住所1(漢字)
            If Me.txtAddress1Kanji.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0206.Text)
                Me.txtAddress1Kanji.Focus()
                Return False
            End If

            '住所1(カナ)
            If Me.txtAddress1Kana.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0207.Text)
                Me.txtAddress1Kana.Focus()
                Return False
            End If
            If Me.txtAddress1Kana.TextLength <> System.Text.Encoding.GetEncoding(932).GetByteCount(Me.txtAddress1Kana.Text) Then
                Dim prm(2) As String
                prm(0) = Me.lblIR0207.Text
                prm(1) = "半角"
                SuperForm.messageTitle("MNT_W00011", "初期登録", prm)
                Me.txtAddress1Kana.Focus()
                Return False
            End If

            '住所2(カナ、任意)
            If Me.txtAddress2Kana.TextLength <> System.Text.Encoding.GetEncoding(932).GetByteCount(Me.txtAddress2Kana.Text) Then
                Dim prm(2) As String
                prm(0) = Me.lblIR0207.Text
                prm(1) = "半角"
                SuperForm.messageTitle("MNT_W00011", "初期登録", prm)
                Me.txtAddress2Kana.Focus()
                Return False
            End If

            '電話番号
            If Me.txtTelNumber.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0208.Text)
                Me.txtTelNumber.Focus()
                Return False
            End If
            ' Presence is checked first, so an empty number gets the required-field message rather
            ' than the format message.
            If Not Validator.isNumberHyphenOnly(Me.txtTelNumber.Text) Then
                SuperForm.messageTitle("UTL_E20012", "初期登録", Me.lblIR0208.Text)
                Me.txtTelNumber.Focus()
                Return False
            End If

            'FAX番号
            If Me.txtFaxNumber.Text <> String.Empty AndAlso Not Validator.isNumberHyphenOnly(Me.txtFaxNumber.Text) Then
                SuperForm.messageTitle("UTL_E20012", "初期登録", Me.lblIR0209.Text)
                Me.txtFaxNumber.Focus()
                Return False
            End If

            ' The remaining checks depend on the customer type, and a type outside the listed
            ' cases fails validation instead of passing through.
            Select Case Me.KokyakuTypeStrictly
                Case CS_KOKYAKU_TYPE_AO
                    'サポートメールアドレス
                    If Me.txtSupportMailAddress.Text = String.Empty Then
                        ' For this customer type the support mail address is required and must
                        ' also satisfy the mail format rule.
                        SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0210.Text)
                        Me.txtSupportMailAddress.Focus()
                        Return False
                    End If
                    If Not Validator.isMailRule(Me.txtSupportMailAddress.Text) Then
                        SuperForm.messageTitle("UTL_E20014", "初期登録", Me.lblIR0210.Text)
                        Me.txtSupportMailAddress.Focus()
                        Return False
                    End If
                ' For this type the contract-ID checks run only when the already-contracted option
                ' is selected; otherwise nothing further is validated.
                Case CS_KOKYAKU_TYPE_EU
                    '契約済みの場合
                    If optPrepared.Checked Then
                        'EUサービス契約ID
                        If Me.txtEuKokyakuCd.Text = String.Empty Then
                            ' The contract ID is required here; this message takes no label
                            ' argument.
                            SuperForm.messageTitle("UTL_E20025", "初期登録")
                            Me.txtEuKokyakuCd.Focus()
                            Return False
                        End If

                        'EUサービス契約ID数字チェック
                        If Not Validator.isNumberOnly(Me.txtEuKokyakuCd.Text) Then
                            ' The ID must be digits only before the existence lookup is attempted.
                            SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0221.Text)
                            Me.txtEuKokyakuCd.Focus()
                            Return False
                        End If

                        'EUサービス契約ID既登録チェック
                        If IsExistKaishaInfo(Me.PcLicenceId, Me.txtEuKokyakuCd.Text) = True Then
                            ' Once the ID is known to exist, it is stored trimmed, and the
                            ' customer ID is looked up before the limit check, which receives both
                            ' KokyakuId and the contract ID.
                            Me.InKokyakuCd = Me.txtEuKokyakuCd.Text.Trim()

                            '顧客IDを取得する
                            Call GetKokyakuId(Me.PcLicenceId, Me.KokyakuId)

                            '上限チェック
                            Me._iMobProcKbn = CheckLimitMobileUserLicense(Me.KokyakuId, Me.txtEuKokyakuCd.Text)
                            ' A limit-check result of 9 fails validation; any other value remains
                            ' in _iMobProcKbn after the method returns True.
                            If Me._iMobProcKbn = 9 Then
                                Return False
                            End If
                        Else
                            ' No message is shown here when the ID lookup returns False; the
                            ' method just returns False.
                            Return False
                        End If
                    End If
                ' This type needs no checks beyond the common fields above.
                Case CS_KOKYAKU_TYPE_DS
                     'デフォルトの処理は行わない
                Case Else
                    ' Unknown types are logged and reported to the user, and validation fails.
                    Me.LogError("未知の顧客種別：" & Me.KokyakuType)
                    SuperForm.messageTitle("UTL_E20021", "初期登録", "顧客種別")
                    Return False
            End Select
        Catch ex As Exception
            ' Any unexpected exception, including one from the lookup calls above, is logged with
            ' its stack trace and reported as a generic error, and the caller just sees False.
            Me.LogError("課金情報登録 (会社情報) 入力チェック時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", "入力データの判別情報")
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        ' Reached only when no check returned early.
        Return True
    End Function

    ''' <summary>
    ''' 初期登録用の入力チェック (支払情報 カード情報)
    ''' </summary>
    ''' <returns></returns>
    Private Function IsValidCardInfoTouroku() As Boolean

        ' The expiry is held as fixed-width yyyy/MM text so that it can be compared with the
        ' current month as a string.
        Dim strCardYukoYM As String = String.Empty
        Dim strNowYM As String = String.Empty
        Dim strCardNameTrimmedSpace As String = String.Empty
        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'カード番号(1)
            If Me.txtCardNumber1.Text = String.Empty Then
                ' Empty and format checks are separate, so an empty group gets the required-field
                ' message; all four groups report against the same card-number label.
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber1.Focus()
                Return False
            End If
            ' Each of the four groups must be exactly four digits, so only a 4-4-4-4 split of 16
            ' digits is accepted.
            If (Not Validator.isNumberOnly(Me.txtCardNumber1.Text)) OrElse Me.txtCardNumber1.TextLength <> 4 Then
                SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber1.Focus()
                Return False
            End If

            'カード番号(2)
            If Me.txtCardNumber2.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber2.Focus()
                Return False
            End If
            If (Not Validator.isNumberOnly(Me.txtCardNumber2.Text)) OrElse Me.txtCardNumber2.TextLength <> 4 Then
                SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber2.Focus()
                Return False
            End If

            'カード番号(3)
            If Me.txtCardNumber3.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber3.Focus()
                Return False
            End If
            If (Not Validator.isNumberOnly(Me.txtCardNumber3.Text)) OrElse Me.txtCardNumber3.TextLength <> 4 Then
                SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber3.Focus()
                Return False
            End If

            'カード番号(4)
            If Me.txtCardNumber4.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber4.Focus()
                Return False
            End If
            If (Not Validator.isNumberOnly(Me.txtCardNumber4.Text)) OrElse Me.txtCardNumber4.TextLength <> 4 Then
                SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0401.Text)
                Me.txtCardNumber4.Focus()
                Return False
            End If
            ' Assembled as, for example, 1234-5678-9012-3456 and stored before the expiry and
            ' holder checks, so CardNumber is already set even if a later check fails.
            Me.CardNumber = Me.txtCardNumber1.Text & "-" & Me.txtCardNumber2.Text & "-" & Me.txtCardNumber3.Text & "-" & Me.txtCardNumber4.Text

            'カードの有効期限年
            If Me.cmbYuukouKigenYear.Text() = String.Empty Then
                ' Combo box Text is checked for presence and digits before any numeric conversion
                ' below.
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0402.Text)
                Me.cmbYuukouKigenYear.Focus()
                Return False
            End If
            If Not Validator.isNumberOnly(Me.cmbYuukouKigenYear.Text()) Then
                SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0402.Text)
                Me.cmbYuukouKigenYear.Focus()
                Return False
            End If

            'カードの有効期限月
            If Me.cmbYuukouKigenMonth.Text() = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0402.Text)
                Me.cmbYuukouKigenMonth.Focus()
                Return False
            End If
            If Not Validator.isNumberOnly(Me.cmbYuukouKigenMonth.Text()) Then
                SuperForm.messageTitle("UTL_E20011", "初期登録", Me.lblIR0402.Text)
                Me.cmbYuukouKigenMonth.Focus()
                Return False
            End If

            '月の値が範囲外である場合のチェック
            If (CInt(Me.cmbYuukouKigenMonth.Text()) < 1) OrElse (CInt(Me.cmbYuukouKigenMonth.Text()) > 12) Then
                SuperForm.messageTitle("UTL_E20007", "初期登録")
                Me.cmbYuukouKigenMonth.Focus()
                Return False
            End If

            '有効期限には先頭0を追加し yyyy/MM に整形
            strCardYukoYM = Me.cmbYuukouKigenYear.Text().PadLeft(4, "0"c) & "/" & Me.cmbYuukouKigenMonth.Text().PadLeft(2, "0"c)
            ' The current year and month are built in the same padded form, so both sides of the
            ' comparison have equal length.
            strNowYM = Now.Year.ToString.PadLeft(4, "0"c) & "/" & Now.Month.ToString.PadLeft(2, "0"c)

            '有効期限の日付型チェック
            If Not IsDate(strCardYukoYM) Then
                ' A year and month that do not parse as a date send the user back to the year box.
                SuperForm.messageTitle("UTL_E20009", "初期登録", Me.lblIR0402.Text)
                Me.cmbYuukouKigenYear.Focus()
                Return False
            End If

            '有効期限が当月より前の場合エラーとする
            If strCardYukoYM < strNowYM Then
                SuperForm.messageTitle("UTL_E20008", "初期登録")
                Me.cmbYuukouKigenYear.Focus()
                Return False
            End If

            '2017/8/24 追加 ここから------------------------------------------------------------
            'EXP_DATE用のyymmに置き換え
            Me.CardYukoKigen = strCardYukoYM.Replace("/", String.Empty).Substring(2, 4)
            '2017/8/24 追加 ここまで------------------------------------------------------------

            'カード名義
            strCardNameTrimmedSpace = Me.txtCardMeigi.Text.Replace(Space(1), String.Empty)
            ' Only half-width spaces are removed, and only for validation. A name made entirely of
            ' spaces therefore counts as empty, and TARO YAMADA is checked as TAROYAMADA, while
            ' the stored holder name keeps its spaces.
            If strCardNameTrimmedSpace = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0403.Text)
                Me.txtCardMeigi.Focus()
                Return False
            End If
            ' The stripped name must be letters and digits only; after this, the box text is
            ' upper-cased and copied to CardMeigi.
            If Not Validator.isAlphaNumberOnly(strCardNameTrimmedSpace) Then
                SuperForm.messageTitle("UTL_E20013", "初期登録", Me.lblIR0403.Text)
                Me.txtCardMeigi.Focus()
                Return False
            End If

            '2017/8/24 追加 ここから------------------------------------------------------------
            Me.txtCardMeigi.Text = Me.txtCardMeigi.Text.ToUpper()
            '2017/8/24 追加 ここまで------------------------------------------------------------

            '2017/8/24 追加 ここから------------------------------------------------------------
            Me.CardMeigi = Me.txtCardMeigi.Text
            ' The card company is taken from the list box's selected value converted to text.
            Me.CardKaishaId = CStr(Me.lbxCreditCardCompanies.SelectedValue)
            '2017/8/24 追加 ここまで------------------------------------------------------------

        Catch ex As Exception
            ' Conversion or control errors in any step above end up here and fail validation with
            ' a generic message.
            Me.LogError("課金情報登録 (支払情報：カード情報入力) 入力チェック時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", "入力データの判別情報")
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 初期登録用の入力チェック (シス管情報)
    ''' </summary>
    ''' <returns></returns>
    Private Function IsValidSystemKanrishaTouroku() As Boolean

        Dim strShimeiKanaTrimmedSpace As String = String.Empty
        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            'ユーザーID
            If Me.txtUserId.Text <> String.Empty Then
                ' The user ID is optional. When one is typed, it must match the ID rule and then
                ' pass CanUseUserId, and no message is shown here if that call returns False.
                If Not Validator.isUserId(Me.txtUserId.Text) Then
                    SuperForm.messageTitle("UTL_E20014", "初期登録", Me.lblIR0501.Text)
                    Me.txtUserId.Focus()
                    ' SelectAll highlights the rejected entry so the user can retype over it
                    ' directly.
                    Me.txtUserId.SelectAll()
                    Return False
                End If

                If Not Me.CanUseUserId(Me.txtUserId.Text, False, True) Then
                    Return False
                End If
            End If

            '氏名(漢字)
            If Me.txtShimeiKanji.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0504.Text)
                Me.txtShimeiKanji.Focus()
                Return False
            End If

            '氏名(カナ)
            If Me.txtShimeiKana.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0506.Text)
                Me.txtShimeiKana.Focus()
                Return False
            End If
            ' The same half-width rule as the other kana fields.
            If Me.txtShimeiKana.TextLength <> System.Text.Encoding.GetEncoding(932).GetByteCount(Me.txtShimeiKana.Text) Then
                Dim prm(2) As String
                prm(0) = Me.lblIR0506.Text
                prm(1) = "半角"
                SuperForm.messageTitle("MNT_W00011", "初期登録", prm)
                Me.txtShimeiKana.Focus()
                Return False
            End If

            'パスワード
            If Me.txtPassword.Text = String.Empty Then
                SuperForm.messageTitle("UTL_E20010", "初期登録", Me.lblIR0508.Text)
                Me.txtPassword.Focus()
                Return False
            End If
            ' Length is checked before isPassword so that a short password gets the specific
            ' eight-character message; for example, a 7-character entry fails here whatever else
            ' it contains.
            If Me.txtPassword.Text.Length < 8 Then
                SuperForm.messageTitle("UTL_E20015", "初期登録", Me.lblIR0508.Text, "８桁以上")
                Me.txtPassword.Focus()
                Me.txtPassword.SelectAll()
                Return False
            End If

            If Not Validator.isPassword(Me.txtPassword.Text) Then
                SuperForm.messageTitle("UTL_E20014", "初期登録", Me.lblIR0508.Text)
                Me.txtPassword.Focus()
                Me.txtPassword.SelectAll()
                Return False
            End If

            'パスワードチェック
            If Me.txtPasswordCheck.Text <> Me.txtPassword.Text Then
                SuperForm.messageTitle("UTL_E20017", "初期登録", Me.lblIR0510.Text, Me.lblIR0508.Text)
                Me.txtPasswordCheck.Focus()
                Me.txtPasswordCheck.SelectAll()
                Return False
            End If

            ' The hash is computed only after every check in this method has passed, so
            ' HashedPassword is not set from a password rejected here.
            Me.HashedPassword = StringUtil.chgSHA(Me.txtPassword.Text)
        Catch ex As Exception
            Me.LogError("システム管理者情報登録入力チェック時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", "入力データの判別情報")
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' PC管理ステータス
    ''' </summary>
    ''' <param name="pcKnrStatus"></param>
    ''' <returns>チェック結果</returns>
    Private Function IsValidPcKanriStatus(ByVal pcKnrStatus As String) As Boolean

        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '2017/8/24 変更 ここから------------------------------------------------------------
            Dim intPcKnrStatus As Integer
            ' IIf evaluates both branches and returns Object. CInt then turns an empty status into
            ' -1 and numeric text into its value, while non-numeric text throws and is caught
            ' below as False.
            intPcKnrStatus = CInt(IIf(String.IsNullOrEmpty(pcKnrStatus), -1, pcKnrStatus))

            Select Case (intPcKnrStatus)
                ' Only statuses 1 and 4 are valid; for example, 0, or -1 from an empty string,
                ' returns False.
                Case 1, 4
                Case Else
                    Return False
            End Select
            '2017/8/24 変更 ここまで------------------------------------------------------------

        Catch ex As Exception
            Me.LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 顧客管理ステータス
    ''' </summary>
    ''' <returns>チェック結果</returns>
    Private Function IsValidKokyakuKanriStatus(ByVal kkykKnrStatus As String) As Boolean

        Dim bRtn As Boolean
        Dim intKkykKnrStatus As Integer

        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' Empty maps to -1. Statuses 0, 1 and 4 are accepted, so an empty or unlisted status
            ' yields False.
            intKkykKnrStatus = CInt(IIf(String.IsNullOrEmpty(kkykKnrStatus), -1, kkykKnrStatus))

            Select Case (intKkykKnrStatus)
                Case 1, 0, 4
                    bRtn = True
                Case Else
                    bRtn = False
            End Select

        Catch ex As Exception
            Me.LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            bRtn = False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        ' bRtn is False on the exception path and otherwise holds the Select result.
        Return bRtn
    End Function

    ''' <summary>
    ''' 課金情報登録確認
    ''' </summary>
    ''' <param name="kkykKnrStatus"></param>
    ''' <param name="isRegedKakinInfo"></param>
    ''' <returns></returns>
    Private Function CheckRegisteredKakinJyouhou(ByVal kkykKnrStatus As String, ByRef isRegedKakinInfo As Boolean) As Boolean

        Dim intKkykKnrStatus As Integer

        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' Status 0 means billing information is registered, and 1 and 4 mean it is not. For
            ' any other value, including -1 from an empty string, False is returned and
            ' isRegedKakinInfo is left as the caller passed it.
            intKkykKnrStatus = CInt(IIf(String.IsNullOrEmpty(kkykKnrStatus), -1, kkykKnrStatus))

            Select Case (intKkykKnrStatus)
                Case 1
                    isRegedKakinInfo = False
                Case 0
                    isRegedKakinInfo = True
                Case 4
                    isRegedKakinInfo = False
                Case Else
                    Return False
            End Select

        Catch ex As Exception
            Me.LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' システム管理者登録確認
    ''' </summary>
    ''' <param name="pcLcncId"></param>
    ''' <param name="isRegedSysAdm"></param>
    ''' <returns></returns>
    Private Function CheckRegisteredKanrishaJyouhou(ByVal pcLcncId As String, ByRef isRegedSysAdm As Boolean) As Boolean
        Dim iSysAdmCount As Long = 0
        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")
            ' Registration is decided by the administrator count for the licence: 0 means none is
            ' registered, and any other count means one is. If the count query returns False, the
            ' flag is left untouched and False is returned.
            If Me.GetSystemAdministratorCount(pcLcncId, iSysAdmCount) Then
                If iSysAdmCount = 0 Then
                    isRegedSysAdm = False
                Else
                    isRegedSysAdm = True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Me.LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' PC管理情報登録確認
    ''' </summary>
    ''' <param name="pcKnrStatus"></param>
    ''' <param name="isRegedPcKanriInfo"></param>
    ''' <returns></returns>
    Private Function CheckRegisteredPcKanriJyouhou(ByVal pcKnrStatus As String, ByRef isRegedPcKanriInfo As Boolean) As Boolean

        Dim intPcKnrStatus As Integer

        Try
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            intPcKnrStatus = CInt(IIf(String.IsNullOrEmpty(pcKnrStatus), -1, pcKnrStatus))

            ' Only status 0 counts as registered. Any other number, including -1 from an empty
            ' string, counts as not registered, and True is still returned.
            If intPcKnrStatus <> 0 Then
                isRegedPcKanriInfo = False
            Else
                isRegedPcKanriInfo = True
            End If

        Catch ex As Exception
            Me.LogError("予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            Return False
        Finally
            Me.LogDebug(System.Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' PCライセンス管理テーブルのレコードが途中で変わっていないかを判定する
    ''' </summary>
    ''' <returns></returns>
    Private Function IsChangedPcKanriStatus() As Boolean

        Dim strLastPcKanriStatus As String = String.Empty
        Dim strInitPcKanriStatus As String = String.Empty
        Dim bIsChanged As Boolean = False
        Dim strTmp As String = String.Empty

        Try
            ' A failed reread is treated as a change: True is returned without closing the dialog
            ' or showing a message.
            If Not GetPcKanriStatus(PcLicenceId, strTmp) Then
                Return True
            Else
                strLastPcKanriStatus = strTmp
            End If

            ' PcKanriStatus is the stored status that the fresh value is compared against.
            strInitPcKanriStatus = PcKanriStatus

            ' The statuses are compared as strings, so any textual difference counts as a change.
            If strLastPcKanriStatus <> strInitPcKanriStatus Then
                '初期登録中にPC管理ステータスが変化した場合（ --> ユーザーが所持していたPCから実行されたことが想定されるため）、ライセンス利用停止ににもっていくことはできないため、アプリケーションを強制終了する
                LogWarn("初期登録中に端末管理ステータスが変化：(旧) " & strInitPcKanriStatus & " → (新) " & strLastPcKanriStatus)
                SuperForm.messageTitle("UTL_W20001", "初期登録")
                bIsChanged = True
                ' Exit confirmation is turned off, and outParams report an aborted run with an
                ' empty licence ID before Close, so code reading outParams after the dialog closes
                ' sees the abort.
                Me.IsNeedExitConfirmation = False
                outParams("ExitStatus") = IRStat.Aborted
                outParams("PcLicenceId") = String.Empty
                ' DialogResult is set to Abort before Close so the dialog ends with that result.
                DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Close()
            Else
                ' An unchanged status is logged at info level and False is returned, letting the
                ' caller continue.
                Me.LogInfo("端末管理ステータス変化無し：" & strLastPcKanriStatus)
                bIsChanged = False
            End If
        Catch ex As Exception
            LogError("端末管理ステータス状態変化チェック時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", "ご利用手続き確認情報")
            ' An exception also returns True but, unlike a detected change, only shows an error
            ' message and leaves the dialog open.
            Return True
        End Try

        Return bIsChanged
    End Function

    ''' <summary>
    ''' 顧客管理テーブルのレコードが途中で変わっていないかを判定する
    ''' (PC管理が初期化されている可能性があるため)
    ''' </summary>
    ''' <returns></returns>
    Private Function IsChangedKokyakuKanriStatus() As Boolean

        Dim strLastKkykKnrStatus As String = String.Empty
        Dim strInitKkykKnrStatus As String = String.Empty
        Dim bIsChanged As Boolean = False
        Dim strTmp As String = String.Empty

        Try
            ' Follows the same pattern as the PC status check, applied to the customer management
            ' status; a failed read counts as a change.
            If Not GetKokyakuKanriStatus(PcLicenceId, strTmp) Then
                Return True
            Else
                strLastKkykKnrStatus = strTmp
            End If

            strInitKkykKnrStatus = KokyakuKanriStatus

            ' A mismatch runs the same abort sequence: a warning log, a message, outParams set to
            ' Aborted with an empty licence ID, and the dialog closed with Abort.
            If strLastKkykKnrStatus <> strInitKkykKnrStatus Then
                '初期登録中に顧客管理ステータスが変化した場合、ライセンス利用停止ににもっていくことはできないため、アプリケーションを強制終了する
                LogWarn("初期登録中に顧客管理ステータスが変化：(旧) " & strInitKkykKnrStatus & " → (新) " & strLastKkykKnrStatus)
                SuperForm.messageTitle("UTL_W20001", "初期登録")
                bIsChanged = True
                Me.IsNeedExitConfirmation = False
                outParams("ExitStatus") = IRStat.Aborted
                outParams("PcLicenceId") = String.Empty
                DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Close()
            Else
                Me.LogInfo("顧客管理ステータス変化無し：" & strLastKkykKnrStatus)
                bIsChanged = False
            End If
        Catch ex As Exception
            LogError("顧客管理ステータス状態変化チェック時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", "ご利用手続き確認情報")
            ' As in the PC check, an exception returns True without closing the dialog.
            Return True
        End Try

        Return bIsChanged
    End Function

    ''' <summary>
    ''' システム管理情報テーブルのレコードが途中で変わっていないかを判定する
    ''' (PC管理が初期化されている可能性があるため)
    ''' </summary>
    ''' <returns></returns>
    Private Function IsChangedKanrishaJyouhou() As Boolean

        Dim bLastIsRegSysAdmInfo As Boolean = False
        Dim bInitIsRegSysAdmInfo As Boolean = False
        Dim bIsChanged As Boolean = False
        Dim bTmp As Boolean = False

        Try
            ' Reuses CheckRegisteredKanrishaJyouhou to learn whether an administrator exists now;
            ' if that call returns False, the result counts as a change.
            If Not CheckRegisteredKanrishaJyouhou(PcLicenceId, bTmp) Then
                Return True
            Else
                bLastIsRegSysAdmInfo = bTmp
            End If

            ' Only presence versus absence is compared, not the count, so going from one
            ' administrator to two is not a change.
            bInitIsRegSysAdmInfo = IsRegisteredKanrishaJyouhou

            '初期登録開始時とシス管情報の有無が異なる場合
            If bLastIsRegSysAdmInfo <> bInitIsRegSysAdmInfo Then
                '初期登録中にシス管情報管理ステータスが変化した場合、ライセンス利用停止ににもっていくことはできないため、アプリケーションを強制終了する
                LogWarn("初期登録中にシステム管理者登録状態が変化：(旧) " & bInitIsRegSysAdmInfo & " → (新) " & bLastIsRegSysAdmInfo)
                ' A difference triggers the same abort sequence as the other two state checks.
                SuperForm.messageTitle("UTL_W20001", "初期登録")
                bIsChanged = True
                Me.IsNeedExitConfirmation = False
                outParams("ExitStatus") = IRStat.Aborted
                outParams("PcLicenceId") = String.Empty
                DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Close()
            Else
                Me.LogInfo("システム管理者登録状態変化無し：" & bLastIsRegSysAdmInfo)
                bIsChanged = False
            End If
        Catch ex As Exception
            LogError("システム管理者情報状態変化チェック時エラー：予期しない例外エラーが発生しました。【メソッド】" & System.Reflection.MethodBase.GetCurrentMethod().Name & "【エラーメッセージ】" & ex.Message & "【StackTrace】" & ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", "ご利用手続き確認情報")
            ' Exceptions return True without closing the dialog, matching the other two checks.
            Return True
        End Try

        Return bIsChanged
    End Function

End Class
