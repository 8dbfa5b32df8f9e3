' Registers a new terminal's contract, customer, administrator-user and terminal data, and looks
' up related IDs. ChgUsePcLicenceId and GetKokyakuId each run one query and accept only a
' single-row result. RegistAllDataUnified stops early if any status flag reports a change or if a
' typed customer code or user ID is refused. It then issues the customer code, admin user ID,
' group ID and communication group IDs, queues every insert into one BatchSqlInfo, runs it with a
' single ExecuteNonQuery, and checks one result table per queued statement. The issued values live
' in instance members such as SeqKokyakuCd, SeqKanriUserId, SeqKanriGroupId and SeqCommGroupId.
' Each is issued only while still empty, so a repeated call reuses values issued earlier.
Imports System.Reflection
Imports UTL2LO03
Imports System.Windows.Forms
Imports UTL2WC02.UTL2WC02Common


Partial Public Class InitialRegister
    Inherits SuperDialog


#Region " 上級ファンクション変数を定義する "


#End Region

#Region " 定数を定義する "

    ' 顧客タイプ


#End Region

#Region " コントロール "

#End Region

#Region "編集したファンクション"

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 使用する端末個別ライセンスＩＤを返します。
    ''' </summary>
    ''' <param name="pcLicenceId">a:発番した端末個別ライセンスＩＤ</param>
    ''' <returns>
    ''' 【過去データ有り】以下の内容をRETURN_VALUEに返します。
    '''     d:使用する端末個別ライセンスＩＤ
    ''' 【過去データ無し】以下の内容をRETURN_VALUEに返します。
    '''     a:発番した端末個別ライセンスＩＤ
    ''' </returns>
    ''' --------------------------------------------------------------------------------------------
    Public Function ChgUsePcLicenceId(ByVal pcLicenceId As String) As String

        ' Every failure, including a failed query, is logged in the Catch below and turned into a
        ' String.Empty result. Callers must treat an empty string as failure, not as an ID.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")

            ' Starts as the issued ID, but the only path that reaches the Return sets it from the
            ' query row. A result with zero rows throws and ends in String.Empty, so the input is
            ' never returned unchanged.
            Dim returnValue As String = pcLicenceId

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                ' Declared outside the inner Try so the Select below can read the query result
                ' after the status checks.
                Dim result As IDataAccessResult
                Dim dataSet As DataSet

                ' The inner Try only rethrows and disposes. Logging and the empty-string result
                ' come from the outer Catch.
                Try

                    ' Looks up the licence ID to use for the issued one, with the issued ID bound
                    ' as the PcLicenceId parameter.
                    result = accessor.ExecuteQuery("UTL2WC020004", _
                                                   New String() {"PcLicenceId"}, _
                                                   New Object() {pcLicenceId})

                    ' A nonzero ResultCode means the accessor reported a failure. Its ErrorMessage
                    ' becomes the exception text and ends up in the error log.
                    If (result.ResultCode <> 0) Then
                        Throw New Exception(result.ErrorMessage)
                    End If

                    ' The query must come back as exactly one table. A missing DataSet, or any
                    ' other table count, is reported as a system error.
                    dataSet = result.DataSet
                    If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> 1)) Then
                        Throw New Exception("システムエラー")
                    End If

                    ' Exactly one row is accepted. Zero rows, or several rows for one licence ID,
                    ' both raise the count error.
                    Select Case dataSet.Tables(0).Rows.Count

                        ' A column value of Nothing or "" is rejected here. A database NULL
                        ' arrives as DBNull.Value, which passes this test; the DirectCast below
                        ' then throws InvalidCastException, and that is also caught and logged by
                        ' the outer Catch.
                        Case 1
                            If (dataSet.Tables(0).Rows(0)("pc_kobetsu_licence_id") Is Nothing) OrElse _
                                dataSet.Tables(0).Rows(0)("pc_kobetsu_licence_id").Equals(String.Empty) Then
                                Throw New Exception("有効な端末個別ライセンスＩＤが NULL or 空")
                            End If
                            ' DirectCast requires the column to hold a String. A value of any
                            ' other type throws and the method returns String.Empty.
                            returnValue = DirectCast(dataSet.Tables(0).Rows(0)("pc_kobetsu_licence_id"), String)

                        ' Covers both zero rows and more than one row.
                        Case Else
                            Throw New Exception("取得件数エラー")

                    End Select


                Catch ex As Exception
                    ' Hands the error to the outer Catch, which logs it and returns String.Empty.
                    Throw ex
                Finally
                    ' Releases the accessor even when the query throws, before the Using block
                    ' ends.
                    accessor.Dispose()
                End Try

            End Using


            ' Reached only after a single row with a non-empty licence ID was read.
            Return returnValue


        Catch ex As Exception

            ' Records the method name, message and stack trace, because the caller receives only
            ' an empty string.
            LogError("端末個別ライセンスＩＤの取得エラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            ' The empty string is the failure signal for this method.
            Return String.Empty

        Finally

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")

        End Try

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 端末個別ライセンスＩＤより顧客ＩＤを取得する
    ''' </summary>
    ''' <param name="strPcLicenceId">a:発番した端末個別ライセンスＩＤ</param>
    ''' <param name="returnValue">d:顧客ＩＤ</param>
    ''' <returns>True/False</returns>
    ''' --------------------------------------------------------------------------------------------
    Public Function GetKokyakuId(ByVal strPcLicenceId As String, ByRef returnValue As String) As Boolean

        ' Failures are logged and reported as False. Whether returnValue has changed depends on
        ' where the failure happened.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                ' Declared before the inner Try so the row checks below can use the result.
                Dim result As IDataAccessResult
                Dim dataSet As DataSet

                ' As in ChgUsePcLicenceId, the inner Try only rethrows and disposes. The outer
                ' Catch decides the False result.
                Try

                    ' Finds the customer ID for the given licence ID. The parameter name here is
                    ' pc_licence_id, in a different style from the PcLicenceId used elsewhere in
                    ' this file.
                    result = accessor.ExecuteQuery("UTL2WC020904", _
                                                   New String() {"pc_licence_id"}, _
                                                   New Object() {strPcLicenceId})

                    ' A nonzero ResultCode stops the lookup and carries the accessor's message
                    ' into the log.
                    If (result.ResultCode <> 0) Then
                        Throw New Exception(result.ErrorMessage)
                    End If

                    ' One table is required. Anything else is reported as a system error.
                    dataSet = result.DataSet
                    If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> 1)) Then
                        Throw New Exception("システムエラー")
                    End If

                    ' Only a single matching row is accepted. Zero or several rows raise the count
                    ' error.
                    Select Case dataSet.Tables(0).Rows.Count

                        ' ToString turns a database NULL into "" (DBNull.ToString returns an empty
                        ' string), so a NULL kokyaku_id fails the test below. Note that
                        ' returnValue has already been overwritten with "" by then, so the
                        ' caller's variable is changed even though False is returned.
                        Case 1
                            returnValue = dataSet.Tables(0).Rows(0)("kokyaku_id").ToString()
                            If returnValue Is Nothing OrElse returnValue.Equals(String.Empty) Then
                                Throw New Exception("顧客IDが NULL or 空")
                            End If

                        ' Covers no match and duplicate matches for the licence ID alike.
                        Case Else
                            Throw New Exception("取得件数エラー")

                    End Select


                Catch ex As Exception
                    ' Passes the error to the outer Catch, which logs it and returns False.
                    Throw ex
                Finally
                    ' Releases the accessor even if the query or the checks throw.
                    accessor.Dispose()
                End Try

            End Using

            ' True means returnValue now holds a non-empty customer ID from the single row.
            Return True

        Catch ex As Exception

            ' The log line is the only record of why the lookup failed.
            LogError("顧客ＩＤ取得エラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            ' If the failure came before the row was read, the caller's returnValue keeps its
            ' previous value.
            Return False

        Finally

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")

        End Try

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 契約者情報をデータベースに登録する（登録／変更を単一実行）
    ''' </summary>
    ''' <returns>True/False</returns>
    ''' --------------------------------------------------------------------------------------------
    Private Function RegistAllDataUnified() As Boolean

        ' 初期設定
        Dim AppSettingsHatsubanMaxTrial As String = String.Empty
        ' Reused as the "unique value found" flag by both retry loops below. It is reset to False
        ' before each loop.
        Dim IsNeedHatsuban As Boolean = False
        ' Receives the result tables of the batch run further down.
        Dim dataSet As DataSet                          ' DataSet

        ' 実行バッチオブジェクト
        Dim BatObj As New BatchSqlInfo

        ' データアクセス結果
        Dim accessResult As IDataAccessResult

        ' Decided in the customer-insert setup block but queued only later, after UTL2WC020302.
        ' The same variable is later reused to carry the current SQL ID into the batch error
        ' messages.
        Dim SqlIdInsCustomer As String = String.Empty
        ' Stays Nothing when the billing information is already registered. In that case the
        ' customer insert is never queued, so the Nothing value is never used.
        Dim SqlProcparamInsCustomer() As String = Nothing
        Dim SqlValueparamInsCustomer() As Object = Nothing
        Dim KanriStatus As String = String.Empty
        ' Numeric form of KokyakuKanriStatus, used only to decide whether the card row is queued.
        Dim intKanriStatus As Integer

        ' Failures found by validation return False quietly. Any exception, from here to the batch
        ' run, is logged and shows the UTL_E20003 message before returning False.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")
            'ログ出力
            LogInfo("ＤＢ登録開始")

            ' CInt throws if KokyakuKanriStatus is not numeric. That exception lands in the Catch,
            ' so registration stops before any SQL is queued.
            intKanriStatus = CInt(KokyakuKanriStatus)

            ' 端末管理ステータスの変更がない（がないとき登録／変更を実行する）時を正とする
            If Me.IsChangedPcKanriStatus() = False Then
                ' ログ出力
                LogInfo("端末管理ステータス状態：正常：" & Me.PcKanriStatus)
            Else
                ' ログ出力
                LogError("端末管理ステータス状態：異常：" & Me.PcKanriStatus)
                ' Stops before any batch statement is built, so nothing is written.
                Return False
            End If

            ' 顧客管理ステータスの変更がない（がないとき登録／変更を実行する）時を正とする
            If Me.IsChangedKokyakuKanriStatus() = False Then
                ' ログ出力
                LogInfo("顧客管理ステータス状態：正常：" & Me.KokyakuKanriStatus)
            Else
                ' ログ出力
                LogError("顧客管理ステータス状態：異常：" & Me.KokyakuKanriStatus)
                ' Like the terminal status check above, this stops before anything is queued.
                Return False
            End If

            ' 変更があった（がないとき変更を実行する）時を正とする
            If Me.IsChangedKanrishaJyouhou() = False Then
                ' ログ出力
                LogInfo("システム管理者情報登録状態：正常：" & Me.IsRegisteredKanrishaJyouhou.ToString)
            Else
                ' ログ出力
                LogError("システム管理者情報登録状態：異常：" & Me.IsRegisteredKanrishaJyouhou.ToString)
                ' A reported change in the administrator information also stops the run with no
                ' writes.
                Return False
            End If

            ' 変更があった（がないとき変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKakinJyouhou = False Then
                ' 対象者が「EU」で顧客コードが入力されているならば、入力された顧客コードをチェックする
                If KokyakuTypeStrictly = CS_KOKYAKU_TYPE_EU AndAlso txtEuKokyakuCd.Text <> String.Empty Then
                    ' 入力された顧客コードが保有可能ならば
                    If Me.IsExistKaishaInfo(Me.PcLicenceId, txtEuKokyakuCd.Text) = True Then
                        ' ログ出力
                        LogInfo("入力された顧客コード：使用可能：" & txtEuKokyakuCd.Text)
                    Else
                        ' ログ出力
                        LogInfo("入力された顧客コード：使用不可：" & txtEuKokyakuCd.Text)
                        ' Only an EU customer who typed a code reaches this check. A code refused
                        ' by IsExistKaishaInfo ends the run with False and no error message box.
                        Return False
                    End If
                End If
            End If

            ' 変更があった（がないとき変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKanrishaJyouhou = False Then
                ' 画面で入力したユーザーＩＤをチェックし、使えるものならば使用する
                If txtUserId.Text <> String.Empty Then
                    ' 入力されたユーザーＩＤが利用可能ならば
                    If Me.CanUseUserId(txtUserId.Text, False, True) = True Then
                        ' ログ出力
                        LogInfo("入力されたユーザーＩＤ：使用可能：" & txtUserId.Text)
                    Else
                        ' ログ出力
                        LogInfo("入力されたユーザーＩＤ：使用不可：" & txtUserId.Text)
                        ' A typed user ID that CanUseUserId refuses ends the run. An empty user ID
                        ' field skips this check entirely.
                        Return False
                    End If
                End If
            End If

            ' 実行回数を設定
            If Me.GetAppSettings("HatsubanMaxTrial", AppSettingsHatsubanMaxTrial) = True Then
                ' ログ出力
                LogInfo("シーケンス発番最大試行回数取得：成功：" & AppSettingsHatsubanMaxTrial)
            Else
                ' 例外処理
                Throw New Exception("シーケンス発番最大試行回数取得：失敗")
            End If

            ' 変更があった（がないとき変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKakinJyouhou = False Then
                ' シーケンスによる顧客コードが未発番ならば
                If Me.SeqKokyakuCd = String.Empty Then
                    ' 対象者が「AO」または「DS」ならば
                    If KokyakuTypeStrictly = CS_KOKYAKU_TYPE_AO _
                        OrElse KokyakuTypeStrictly = CS_KOKYAKU_TYPE_DS Then
                        ' シーケンスによる顧客コードの発番に成功したならば
                        If Me.GetSeqKokyakuCd(Me.SeqKokyakuCd) = True Then
                            ' ログ出力
                            LogInfo("「AO・直販」顧客コード発番：成功：" & Me.SeqKokyakuCd)
                            ' 顧客コードに発番した顧客コードを設定する
                            Me.KokyakuCd = Me.SeqKokyakuCd
                        Else
                            ' 例外処理
                            Throw New Exception("「AO・直販」顧客コード発番：失敗")
                        End If

                        ' 対象者が「EUならば」
                    ElseIf KokyakuTypeStrictly = CS_KOKYAKU_TYPE_EU Then
                        ' 顧客コードに入力されたコードが無いので発番処理を行う
                        If txtEuKokyakuCd.Text = String.Empty Then

                            ' ＥＵで顧客コード未入のとき有効な顧客コード発番できる間に
                            Dim AvailabilityKokyakuCdCount As Long
                            ' Worked example with HatsubanMaxTrial = "3": the first draw has a
                            ' duplicate count of 1, so the loop continues; the second draw has a
                            ' count of 0, so the flag is set and the loop exits. Had all three
                            ' draws been duplicates, the flag would stay False and the exception
                            ' after the loop would fire.
                            IsNeedHatsuban = False
                            ' CType turns the setting into the number of attempts. "0" gives no
                            ' attempts and leads straight to the over-limit exception. A
                            ' non-numeric setting throws InvalidCastException.
                            For i As Integer = 0 To CType(AppSettingsHatsubanMaxTrial, Integer) - 1
                                ' シーケンスによる顧客ＣＤの発番に失敗したならば
                                If Me.GetSeqKokyakuCd(Me.SeqKokyakuCd) = False Then
                                    ' 例外処理
                                    Throw New Exception("「EUで顧客コード入力無し」顧客コード発番：失敗")
                                Else
                                    ' シーケンスにより発番された顧客コードが既存データと重複していないならば
                                    If Me.GetUsedKokyakuCdCount(Me.SeqKokyakuCd, AvailabilityKokyakuCdCount) = False Then
                                        ' 例外処理
                                        Throw New Exception("「EUで顧客コード入力無し」顧客コード発番重複チェック：失敗")

                                    ElseIf AvailabilityKokyakuCdCount = 0 Then
                                        ' シーケンスによる顧客コードの発番に成功したならば
                                        IsNeedHatsuban = True
                                        ' The first unused code wins. SeqKokyakuCd already holds
                                        ' it, because GetSeqKokyakuCd wrote into it by reference.
                                        Exit For
                                    End If
                                End If
                            Next

                            ' 実行回数最大まで確認しても発番できなかったならば
                            If IsNeedHatsuban = False Then
                                ' 例外処理
                                Throw New Exception("「EUで顧客コード入力無し」顧客コード発番最大試行回数超過：" & AppSettingsHatsubanMaxTrial)
                            Else
                                ' ログ出力
                                LogInfo("「EUで顧客コード入力無し」顧客コード発番：成功" & Me.SeqKokyakuCd)

                                ' 顧客コードに発番した顧客コードを設定する
                                Me.KokyakuCd = Me.SeqKokyakuCd
                            End If
                        Else
                            ' 入力された顧客コードを設定する
                            ' ログ出力
                            LogInfo("「EUで顧客コード入力有り」画面入力値を使用" & Me.InKokyakuCd)

                            ' 顧客コードに入力された顧客コードを設定する
                            Me.KokyakuCd = Me.InKokyakuCd
                        End If
                    Else
                        ' 入力された顧客コードを設定する
                        ' ログ出力
                        LogInfo("「EUで顧客コード入力有り」画面入力値を使用" & Me.InKokyakuCd)

                        ' 顧客コードに入力された顧客コードを設定する
                        Me.KokyakuCd = Me.InKokyakuCd
                    End If
                Else
                    ' ログ出力
                    LogInfo("顧客コード発番済み：" & Me.SeqKokyakuCd)
                    ' 顧客コードに発番した顧客コードを設定する
                    Me.KokyakuCd = Me.SeqKokyakuCd
                End If
                ' ログ出力
                LogDebug("使用する顧客コード：" & Me.KokyakuCd)
            End If

            ' 変更があった（がないとき変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKanrishaJyouhou = False Then
                ' シーケンスによる管理用ユーザーＩＤが未発番ならば
                If Me.SeqKanriUserId = String.Empty Then
                    ' 既存データに重複しないすでに発番されたものがないなら、新規データを発番する
                    Dim AvailabilitySeqKanriUserIdCount As Long
                    ' Reset so the outcome of the customer-code loop cannot carry over into this
                    ' one.
                    IsNeedHatsuban = False
                    ' Uses the same HatsubanMaxTrial count and the same issue-then-check pattern
                    ' as the customer-code loop, here with GetSeqKanriUserId and
                    ' GetUsedUserIdCount.
                    For i As Integer = 0 To CType(AppSettingsHatsubanMaxTrial, Integer) - 1
                        ' シーケンスによる新規管理用ユーザーの発番に失敗したならば
                        If Me.GetSeqKanriUserId(Me.SeqKanriUserId) = False Then
                            ' 例外処理
                            Throw New Exception("管理用ユーザーＩＤ発番：失敗")
                        Else
                            ' シーケンスにより発番された管理用ユーザーＩＤが既存データと重複していないならば
                            If Me.GetUsedUserIdCount(Me.SeqKanriUserId, AvailabilitySeqKanriUserIdCount) = False Then
                                ' 例外処理
                                Throw New Exception("管理用ユーザーＩＤ発番重複チェック：失敗")

                            ElseIf AvailabilitySeqKanriUserIdCount = 0 Then
                                ' シーケンスによる新規管理用ユーザーの発番に成功したならば
                                IsNeedHatsuban = True
                                ' A duplicate count of 0 means the issued admin user ID is free.
                                ' It stays in SeqKanriUserId for the user and group-link inserts.
                                Exit For
                            End If
                        End If
                    Next

                    ' 実行回数最大まで確認しても発番できなかったならば
                    If IsNeedHatsuban = False Then
                        ' 例外処理
                        Throw New Exception("管理用ユーザーＩＤ発番最大試行回数超過：" & AppSettingsHatsubanMaxTrial)
                    Else
                        ' ログ出力
                        LogInfo("管理用ユーザーＩＤ発番：成功：" & Me.SeqKanriUserId)
                    End If
                Else
                    ' ログ出力
                    LogInfo("管理用ユーザーＩＤ発番済み：" & Me.SeqKanriUserId)
                End If
                ' ログ出力
                LogDebug("使用する管理用ユーザーＩＤ：" & Me.SeqKanriUserId)


                ' シーケンスによる管理用グループＩＤが未発番ならば
                If Me.SeqKanriGroupId = String.Empty Then
                    ' シーケンスによる新規管理用グループの発番に成功したならば
                    If Me.GetSeqKanriGroupId(Me.SeqKanriGroupId) = True Then
                        ' ログ出力
                        LogInfo("管理用グループＩＤ発番：成功：" & Me.SeqKanriGroupId)
                    Else
                        ' 例外処理
                        Throw New Exception("管理用グループＩＤ発番：失敗")
                    End If
                Else
                    ' ログ出力
                    LogInfo("管理用グループＩＤ発番済み：" & Me.SeqKanriGroupId)
                End If
                ' ログ出力
                LogDebug("使用する管理用グループＩＤ：" & Me.SeqKanriGroupId)

                ' コミュニケーショングループＩＤが未発番ならば
                If Me.SeqCommGroupId(0) = String.Empty OrElse Me.SeqCommGroupId(1) = String.Empty Then
                    ' コミュニケーショングループの発番に成功したならば
                    If Me.GetSeqCommGroupId(Me.SeqCommGroupId) = True Then
                        ' ログ出力
                        LogInfo("コミュニケーショングループＩＤ発番：成功：" & Me.SeqCommGroupId(0) & ", " & Me.SeqCommGroupId(1))
                    Else
                        ' 例外処理
                        Throw New Exception("コミュニケーショングループＩＤ発番：失敗")
                    End If
                Else
                    ' ログ出力
                    LogInfo("コミュニケーショングループＩＤ発番済み：" & Me.SeqCommGroupId(0) & ", " & Me.SeqCommGroupId(1))
                End If
                ' ログ出力
                LogDebug("使用するコミュニケーショングループＩＤ：" & Me.SeqCommGroupId(0) & ", " & Me.SeqCommGroupId(1))
            End If

            ' Chooses the customer insert by how the code was obtained. AO, DS, and EU without a
            ' typed code use sequence-issued codes (UTL2WC020304). An EU customer with a typed
            ' code, or any other type, uses UTL2WC020305.
            If Me.IsRegisteredKakinJyouhou = False Then

                ' 顧客設定情報登録
                If KokyakuTypeStrictly = CS_KOKYAKU_TYPE_AO _
                    OrElse KokyakuTypeStrictly = CS_KOKYAKU_TYPE_DS _
                    OrElse (KokyakuTypeStrictly = CS_KOKYAKU_TYPE_EU AndAlso txtEuKokyakuCd.Text = String.Empty) Then
                    ' Used for customer codes issued by the sequence.
                    SqlIdInsCustomer = "UTL2WC020304"
                Else
                    ' Used for a typed EU customer code, and for any type other than AO, DS and
                    ' EU.
                    SqlIdInsCustomer = "UTL2WC020305"
                End If
                ' Parameters are matched to values by position. This name list and the value array
                ' below must keep the same order and length (16 entries each).
                SqlProcparamInsCustomer = New String() { _
                                                 "PcLicenceId", _
                                                 "KokyakuTypeStrictly", _
                                                 "KokyakuCd", _
                                                 "KokyakuKanriStatus", _
                                                 "KaishameiKanji", _
                                                 "KaishameiKana", _
                                                 "DaihyouShimeiKanji", _
                                                 "DaihyouShimeiKana", _
                                                 "Address1Kanji", _
                                                 "Address2Kanji", _
                                                 "Address1Kana", _
                                                 "Address2Kana", _
                                                 "PostalCode", _
                                                 "TelNumber", _
                                                 "FaxNumber", _
                                                 "SupportMailAddress" _
                                             }
                ' The form fields are read at this moment. The same fields are read again for
                ' UTL2WC020302 below.
                SqlValueparamInsCustomer = New Object() { _
                                                 PcLicenceId, _
                                                 KokyakuTypeStrictly, _
                                                 KokyakuCd, _
                                                 KokyakuKanriStatus, _
                                                 txtKaishameiKanji.Text, _
                                                 txtKaishameiKana.Text, _
                                                 txtDaihyouShimeiKanji.Text, _
                                                 txtDaihyouShimeiKana.Text, _
                                                 txtAddress1Kanji.Text, _
                                                 txtAddress2Kanji.Text, _
                                                 txtAddress1Kana.Text, _
                                                 txtAddress2Kana.Text, _
                                                 mtxtPostalCode.Text, _
                                                 txtTelNumber.Text, _
                                                 txtFaxNumber.Text, _
                                                 txtSupportMailAddress.Text _
                                             }
            End If

            ' 初回設定に必要なSQL登録
            LogInfo("SQLID:UTL2WC020002")
            ' Queued first and unconditionally, so result table 0 always belongs to UTL2WC020002
            ' whatever the registration flags are.
            BatObj.Add("UTL2WC020002", _
                                        New String() { _
                                            "HashId", _
                                            "PcLicenceId", _
                                            "OsInfo", _
                                            "DotNetInfo", _
                                            "DranolixInfo" _
                                        }, New Object() { _
                                            Me.HashId, _
                                            Me.PcLicenceId, _
                                            Me.OsInfo, _
                                            Me.DotNetInfo, _
                                            Me.DranolixInfo _
                                        } _
                                       )

            ' 変更がない（変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKakinJyouhou = False Then

                ' The billing-information block queues 5 statements, or 6 when the card row is
                ' added. They run in this order: contract, customer, used-code marker, mail and
                ' pull-sync destinations, card, content path.
                LogInfo("SQLID:UTL2WC020302")
                ' Uses the same 16 parameter names and form values as the customer insert, but
                ' reads the type, code and status through Me.
                BatObj.Add("UTL2WC020302", _
                            New String() { _
                                   "PcLicenceId", _
                                   "KokyakuTypeStrictly", _
                                   "KokyakuCd", _
                                   "KokyakuKanriStatus", _
                                   "KaishameiKanji", _
                                   "KaishameiKana", _
                                   "DaihyouShimeiKanji", _
                                   "DaihyouShimeiKana", _
                                   "Address1Kanji", _
                                   "Address2Kanji", _
                                   "Address1Kana", _
                                   "Address2Kana", _
                                   "PostalCode", _
                                   "TelNumber", _
                                   "FaxNumber", _
                                   "SupportMailAddress" _
                               }, New Object() { _
                                   Me.PcLicenceId, _
                                   Me.KokyakuTypeStrictly, _
                                   Me.KokyakuCd, _
                                   Me.KokyakuKanriStatus, _
                                   txtKaishameiKanji.Text, _
                                   txtKaishameiKana.Text, _
                                   txtDaihyouShimeiKanji.Text, _
                                   txtDaihyouShimeiKana.Text, _
                                   txtAddress1Kanji.Text, _
                                   txtAddress2Kanji.Text, _
                                   txtAddress1Kana.Text, _
                                   txtAddress2Kana.Text, _
                                   mtxtPostalCode.Text, _
                                   txtTelNumber.Text, _
                                   txtFaxNumber.Text, _
                                   txtSupportMailAddress.Text _
                               } _
                              )

                ' 顧客設定情報登録
                LogInfo("SQLID:" & SqlIdInsCustomer)
                ' Both arrays were filled in the setup block above under the same
                ' IsRegisteredKakinJyouhou condition, so they are never Nothing here.
                BatObj.Add(SqlIdInsCustomer, SqlProcparamInsCustomer, SqlValueparamInsCustomer)

                ' 顧客コードシーケンス使用済み登録
                LogInfo("SQLID:UTL2WC020306")
                ' Links the chosen KokyakuCd to this licence, whether the code was issued by the
                ' sequence or typed in.
                BatObj.Add("UTL2WC020306", _
                           New String() { _
                               "PcLicenceId", _
                               "KokyakuCd" _
                           }, New Object() { _
                               Me.PcLicenceId, _
                               Me.KokyakuCd _
                           } _
                          )

                ' 受付メール宛先・プル同期先情報登録
                LogInfo("SQLID:UTL2WC020307")
                ' Passes the customer type as well as the code, so this statement can treat
                ' customer types differently.
                BatObj.Add("UTL2WC020307", _
                           New String() { _
                                             "PcLicenceId", _
                                             "KokyakuTypeStrictly", _
                                             "KokyakuCd" _
                                         }, New Object() { _
                                             Me.PcLicenceId, _
                                             Me.KokyakuTypeStrictly, _
                                             Me.KokyakuCd _
                                         } _
                          )
                ' 初期登録区分が「既存」の場合（読み取り専用となるため）
                If Me.CardKaishaId <> "0" AndAlso intKanriStatus <> 4 Then

                    ' カード管理情報登録
                    LogInfo("SQLID:UTL2WC020501")
                    ' Queued only when CardKaishaId is not "0" and the customer management status
                    ' is not 4. Otherwise the batch has one table fewer, which the table-count
                    ' check below allows for because it compares against BatObj.Count.
                    BatObj.Add("UTL2WC020501", _
                               New String() { _
                                                 "PcLicenceId", _
                                                 "CardNumber", _
                                                 "CardKaishaId", _
                                                 "CardYukoKigen", _
                                                 "CardMeigi" _
                                             }, New Object() { _
                                                 Me.PcLicenceId, _
                                                 Me.CardNumber, _
                                                 Me.CardKaishaId, _
                                                 Me.CardYukoKigen, _
                                                 Me.CardMeigi _
                                             } _
                              )
                End If

                ' コンテンツパス更新(顧客管理テーブル)
                LogInfo("SQLID:UTL2WC020502")
                ' Takes only the licence ID, so it must follow the customer rows queued above in
                ' the same batch.
                BatObj.Add("UTL2WC020502", _
                           New String() { _
                                             "PcLicenceId" _
                                         }, New Object() { _
                                             Me.PcLicenceId _
                                         } _
                          )
            End If

            ' 変更がない（変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKanrishaJyouhou = False Then

                ' ユーザー情報
                LogInfo("SQLID:UTL2WC020604")
                ' Stores HashedPassword, not the typed password. The user row is keyed by the
                ' issued admin ID, and txtUserId.Text is passed separately as UserId.
                BatObj.Add("UTL2WC020604", _
                           New String() { _
                                             "SeqKanriUserId", _
                                             "KokyakuCd", _
                                             "UserId", _
                                             "ShimeiKanji", _
                                             "ShimeiKana", _
                                             "Password" _
                                         }, New Object() { _
                                             Me.SeqKanriUserId, _
                                             Me.KokyakuCd, _
                                             txtUserId.Text, _
                                             txtShimeiKanji.Text, _
                                             txtShimeiKana.Text, _
                                             Me.HashedPassword _
                                         } _
                          )

                ' ユーザーグループ情報
                LogInfo("SQLID:UTL2WC020606")
                ' Ties the issued admin group ID to the customer code chosen earlier.
                BatObj.Add("UTL2WC020606", _
                           New String() { _
                                             "SeqKanriGroupId", _
                                             "KokyakuCd" _
                                         }, New Object() { _
                                             Me.SeqKanriGroupId, _
                                             Me.KokyakuCd _
                                         } _
                          )


                ' Only AO customers get the six communication-group statements. Communication
                ' group IDs are issued for every type in the administrator block, but they are
                ' written only here.
                If Me.KokyakuTypeStrictly = CS_KOKYAKU_TYPE_AO Then
                    ' AOならば連番コミュニケーショングループマスタにデータ追加（管理用）
                    LogInfo("SQLID:UTL2WC020609")
                    ' Element 0 of SeqCommGroupId is the admin-side group.
                    BatObj.Add("UTL2WC020609", _
                               New String() { _
                                                 "SeqCommGroupId", _
                                                 "KokyakuCd" _
                                             }, New Object() { _
                                                 Me.SeqCommGroupId(0), _
                                                 Me.KokyakuCd _
                                             } _
                              )
                    ' AOならば連番コミュニケーショングループマスタにデータ追加（コミュニケーション用）
                    LogInfo("SQLID:UTL2WC020610")
                    ' Element 1 of SeqCommGroupId is the communication-side group.
                    BatObj.Add("UTL2WC020610", _
                               New String() { _
                                                 "SeqCommGroupId", _
                                                 "KokyakuCd" _
                                             }, New Object() { _
                                                 Me.SeqCommGroupId(1), _
                                                 Me.KokyakuCd _
                                             } _
                              )

                    ' AOならばユーザーとコミュニケーショングループの関連付け情報登録（管理用）
                    LogInfo("SQLID:UTL2WC020801")
                    ' Needs the user and group rows queued above, so it must run after
                    ' UTL2WC020604 and UTL2WC020609.
                    BatObj.Add("UTL2WC020801", _
                               New String() { _
                                                 "SeqKanriUserId", _
                                                 "KokyakuCd" _
                                             }, New Object() { _
                                                 Me.SeqKanriUserId, _
                                                 Me.KokyakuCd _
                                             } _
                              )

                    ' AOならばコミュニケーショングループの登録（コミュニケーション用）
                    LogInfo("SQLID:UTL2WC020802")
                    ' Takes only the customer code. Its update count is excused in the check
                    ' below.
                    BatObj.Add("UTL2WC020802", _
                               New String() { _
                                                 "KokyakuCd" _
                                             }, New Object() { _
                                                 Me.KokyakuCd _
                                             } _
                              )

                    ' AOならばユーザーとコミュニケーショングループの関連付け情報登録（コミュニケーション用）
                    LogInfo("SQLID:UTL2WC020803")
                    ' Another of the five statements whose update count may differ from 1.
                    BatObj.Add("UTL2WC020803", _
                               New String() { _
                                                 "SeqKanriUserId", _
                                                 "KokyakuCd" _
                                             }, New Object() { _
                                                 Me.SeqKanriUserId, _
                                                 Me.KokyakuCd _
                                             } _
                              )

                    ' AOなら顧客管理独自テーブルにデータ登録
                    LogInfo("SQLID:UTL2WC020804")
                    ' The last AO statement. Worked example: a fresh AO registration with a card
                    ' row queues 1 + 6 + 2 + 6 + 3 = 18 statements, so the result must contain 18
                    ' tables.
                    BatObj.Add("UTL2WC020804", _
                               New String() { _
                                                 "SeqKanriUserId", _
                                                 "KokyakuCd" _
                                             }, New Object() { _
                                                 Me.SeqKanriUserId, _
                                                 Me.KokyakuCd _
                                             } _
                              )
                End If
            End If

            ' 変更があった（がないとき変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredPcKanriJyouhou = False Then

                ' ダウンロードテーブルのキュー登録
                LogInfo("SQLID:UTL2WC020701")
                ' Controlled by IsRegisteredPcKanriJyouhou, a flag not checked by the validation
                ' steps above.
                BatObj.Add("UTL2WC020701", _
                            New String() { _
                                              "PcLicenceId" _
                                          }, New Object() { _
                                              Me.PcLicenceId _
                                          } _
                            )

                ' 端末情報を登録(セキュリティUSBキーIDは追加)
                LogInfo("SQLID:UTL2WC020702A")
                ' Its update count is excused in the check below.
                BatObj.Add("UTL2WC020702A", _
                            New String() { _
                                              "PcLicenceId" _
                                          }, New Object() { _
                                              Me.PcLicenceId _
                                          } _
                            )

                ' 端末情報を登録（ライセンスID用固定キーは追加しない）
                LogInfo("SQLID:UTL2WC020702B")
                ' Unlike UTL2WC020702A, this statement must report exactly one updated row.
                BatObj.Add("UTL2WC020702B", _
                            New String() { _
                                              "PcLicenceId" _
                                          }, New Object() { _
                                              Me.PcLicenceId _
                                          } _
                            )
            End If

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                ' Holds the row count in the first pass and the reported update count in the
                ' second pass.
                Dim rowCnt As Long

                ' As in the lookups, this inner Try only rethrows and disposes. Logging and the
                ' message box come from the outer Catch.
                Try

                    ' ExecuteNonQueryを実行します。
                    LogInfo("ExecuteNonQuery：実行開始")
                    ' All queued statements run in this single call. Any error after this point
                    ' produces the error message box.
                    accessResult = accessor.ExecuteNonQuery(BatObj)

                    ' A nonzero ResultCode stops the run before any per-statement check.
                    If (accessResult.ResultCode <> 0) Then
                        Throw New Exception(accessResult.ErrorMessage)
                    End If

                    ' 実行結果ＤＳを取得します。
                    dataSet = accessResult.DataSet

                    ' 実行結果チェック
                    If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> BatObj.Count)) Then
                        ' One result table per queued statement is required. A shorter or longer
                        ' result means the tables can no longer be matched to SQL IDs by index.
                        Throw New Exception("システムエラー")
                    End If

                    ' 件数チェック
                    For i As Integer = 0 To dataSet.Tables.Count - 1
                        ' Table i belongs to BatObj(i) in the order of the Add calls above,
                        ' so that order decides which SQL ID an error names. Every table must hold
                        ' exactly one row, including those of the statements excused from the
                        ' update-count check. SqlIdInsCustomer is reused here only to carry the
                        ' current SQL ID into the message.
                        SqlIdInsCustomer = BatObj(i).SqlID
                        rowCnt = dataSet.Tables(i).Rows.Count

                        ' 件数 <> 1 のチェック
                        If rowCnt <> 1 Then
                            ' 例外処理
                            Throw New Exception("ステータス件数エラー：" & SqlIdInsCustomer & " (" & rowCnt & ")")
                        End If

                    Next

                    ' 更新件数チェック
                    For i As Integer = 0 To dataSet.Tables.Count - 1
                        ' The second pass repeats the index matching to report which statement
                        ' broke the rule.
                        SqlIdInsCustomer = BatObj(i).SqlID
                        ' Takes the first column of row 0 as the update count, with "0" supplied
                        ' as the default. For example, a statement reporting 2 updated rows yields
                        ' 2 and fails below, unless its SQL ID is one of the five excused ones.
                        rowCnt = CLng(StringUtil.nvl(dataSet.Tables(i), 0, 0, "0"))

                        ' 件数 <> 1 のチェック
                        If rowCnt <> 1 Then
                            ' UTL2WC020702A、UTL2WC020801、UTL2WC020802、UTL2WC020803、UTL2WC020804の場合、
                            ' 更新件数エラーは無視する。
                            If SqlIdInsCustomer <> "UTL2WC020702A" AndAlso SqlIdInsCustomer <> "UTL2WC020801" AndAlso _
                                SqlIdInsCustomer <> "UTL2WC020802" AndAlso SqlIdInsCustomer <> "UTL2WC020803" AndAlso SqlIdInsCustomer <> "UTL2WC020804" Then

                                ' 例外処理
                                Throw New Exception("ステータス件数エラー：" & SqlIdInsCustomer)
                            End If
                        End If
                    Next

                Catch ex As Exception
                    ' Passes the failure to the outer Catch, which logs it, shows UTL_E20003 and
                    ' returns False.
                    Throw ex
                Finally
                    ' Releases the accessor before the mobile-info step below opens any further
                    ' access.
                    accessor.Dispose()
                End Try

            End Using


            ' 変更がない時（がないとき変更を実行する）において、登録の時を正とする
            If Me.IsRegisteredKakinJyouhou = False Then
                ' Runs only after the batch has passed both checks, and only for an EU customer
                ' who typed a code. _iMobProcKbn 1 updates the mobile base info, 2 deletes all
                ' mobile info for the code, and any other value does neither.
                If KokyakuTypeStrictly = CS_KOKYAKU_TYPE_EU AndAlso txtEuKokyakuCd.Text <> String.Empty Then
                    ' Passes KokyakuId, the typed code and the issued SeqKanriUserId. Nothing
                    ' returned from these calls is checked here; only an exception would reach the
                    ' Catch.
                    If 1 = _iMobProcKbn Then
                        UpdateMobileBaseInf(KokyakuId, txtEuKokyakuCd.Text, SeqKanriUserId)
                    ElseIf 2 = _iMobProcKbn Then
                        DeleteMobileInfAll(txtEuKokyakuCd.Text)
                    End If
                End If
            End If

            ' True means every queued statement ran and passed both checks.
            Return True


        Catch ex As Exception

            ' ログ出力
            LogError("利用情報のＤＢ登録時エラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            ' Only exceptions reach this point. The earlier validation returns give False without
            ' showing this message.
            SuperForm.messageTitle("UTL_E20003", "初期登録")
            ' Issued values stay in the Seq members, so a repeated run reuses them instead of
            ' issuing new ones.
            Return False

        Finally
            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 登録時に使用する顧客コードを発番する
    ''' </summary>
    ''' <param name="returnValue">d:発番した顧客コード</param>
    ''' <returns>
    ''' True/False
    ''' </returns>
    ''' --------------------------------------------------------------------------------------------
    Private Function GetSeqKokyakuCd(ByRef returnValue As String) As Boolean

        Dim errMsg As String = String.Empty

        ' Any failure is logged and reported as False. There is no inner Try here, so the Using
        ' block alone releases the accessor.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                Dim result As IDataAccessResult
                Dim dataSet As DataSet

                ' 顧客コードの発番を行う
                result = accessor.ExecuteQuery("UTL2WC020303A")

                ' A nonzero ResultCode means no code was issued. Its message is logged.
                If (result.ResultCode <> 0) Then
                    Throw New Exception(result.ErrorMessage)
                End If

                ' Exactly one result table is expected from the issue query.
                dataSet = result.DataSet
                If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> 1)) Then
                    Throw New Exception("システムエラー")
                End If

                ' Only a single row is accepted, just as in the lookups.
                Select Case dataSet.Tables(0).Rows.Count

                    Case 1

                        ' Reads seq_kokyaku_cd with String.Empty as the default. returnValue is
                        ' written before the emptiness test, so an empty result also clears the
                        ' caller's variable.
                        returnValue = StringUtil.nvl(dataSet.Tables(0), 0, "seq_kokyaku_cd", String.Empty)
                        If returnValue = String.Empty Then
                            Throw New Exception("取得結果が NULL or 空")
                        End If

                    Case Else
                        Throw New Exception("取得件数エラー")
                End Select
            End Using

            ' The caller's retry loop calls this once per attempt and checks each returned code
            ' with GetUsedKokyakuCdCount.
            Return True

        Catch ex As Exception
            ' ログ出力
            LogError("顧客コード発番エラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)

            ' Returning False makes the caller throw its own issue-failure exception.
            Return False
        Finally

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")

        End Try

    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 発番した顧客コードが既存データに含まれていないか確認する（含まれているなら不可を返す）
    ''' </summary>
    ''' <param name="seqKokyakuCd">a:発番した顧客コード</param>
    ''' <param name="returnValue">d:顧客コードの重複数</param>
    ''' <returns>True/False</returns>
    ''' --------------------------------------------------------------------------------------------
    Private Function GetUsedKokyakuCdCount(ByVal seqKokyakuCd As String, ByRef returnValue As Long) As Boolean
        ' Failures are logged and reported as False. The caller then throws its duplicate-check
        ' failure.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                Dim result As IDataAccessResult
                Dim dataSet As DataSet

                ' 顧客コードの重複チェックを行う
                result = accessor.ExecuteQuery("UTL2WC020303B", _
                                               New String() {"PcLicenceId", "SeqKokyakuCd"}, _
                                               New Object() {PcLicenceId, seqKokyakuCd})

                ' A failed query is reported, not treated as "no duplicates".
                If (result.ResultCode <> 0) Then
                    Throw New Exception(result.ErrorMessage)
                End If

                dataSet = result.DataSet
                ' One table is required.
                If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> 1)) Then
                    Throw New Exception("システムエラー")
                End If

                ' The count query must return a single row. Any other row count is an error, not a
                ' count of zero.
                Select Case dataSet.Tables(0).Rows.Count

                    Case 1

                        ' A missing value falls back to "0", and the caller treats 0 as "code is
                        ' free". The count query also receives this form's PcLicenceId.
                        returnValue = CType(StringUtil.nvl(dataSet.Tables(0), 0, "kokyaku_cd_count", "0"), Long)

                    Case Else
                        ' ログ出力
                        Throw New Exception("取得件数エラー")

                End Select
            End Using

            ' True only says the check ran; the duplicate count is returned in returnValue.
            Return True

        Catch ex As Exception
            ' ログ出力
            LogError("発番した顧客コードの重複チェックエラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)

            ' returnValue keeps its earlier value here, but the caller throws on False, so that
            ' value is not used.
            Return False
        Finally

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")

        End Try
    End Function

    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 登録時に使用する管理用ユーザーＩＤを発番する
    ''' </summary>
    ''' <param name="returnValue">d:発番した管理用ユーザーＩＤ</param>
    ''' <returns>True/False</returns>
    ''' --------------------------------------------------------------------------------------------
    Private Function GetSeqKanriUserId(ByRef returnValue As String) As Boolean

        Dim errMsg As String = String.Empty

        ' Same issue-query pattern as GetSeqKokyakuCd, applied to the admin user sequence.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                Dim result As IDataAccessResult
                Dim dataSet As DataSet

                ' ユーザーＩＤの発番を行う
                result = accessor.ExecuteQuery("UTL2WC020602A")

                ' A nonzero ResultCode means no admin user ID was issued.
                If (result.ResultCode <> 0) Then
                    Throw New Exception(result.ErrorMessage)
                End If

                ' One result table is expected.
                dataSet = result.DataSet
                If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> 1)) Then
                    Throw New Exception("システムエラー")
                End If

                ' Only a single row counts as a successful issue.
                Select Case dataSet.Tables(0).Rows.Count

                    Case 1

                        ' Reads seq_kanri_user_id with String.Empty as the default. An empty
                        ' result clears returnValue and then throws.
                        returnValue = StringUtil.nvl(dataSet.Tables(0), 0, "seq_kanri_user_id", String.Empty)
                        If returnValue = String.Empty Then
                            Throw New Exception("取得結果が NULL or 空")
                        End If

                    Case Else
                        Throw New Exception("取得件数エラー")
                End Select
            End Using

            ' The caller stores the value in SeqKanriUserId and checks it with GetUsedUserIdCount
            ' before accepting it.
            Return True

        Catch ex As Exception
            ' ログ出力
            LogError("管理用ユーザーＩＤ発番エラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)

            ' The caller throws on False, so no further attempts follow an issue failure.
            Return False
        Finally

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")

        End Try

    End Function


    ''' --------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 発番した管理用ユーザーＩＤが既存データに含まれていないか確認する（含まれているなら不可を返す）
    ''' </summary>
    ''' <param name="seqKanriUserId">a:発番した管理用ユーザーＩＤ</param>
    ''' <param name="returnValue">d:ユーザーＩＤの重複数</param>
    ''' <returns>True/False</returns>
    ''' --------------------------------------------------------------------------------------------
    Private Function GetUsedUserIdCount(ByVal seqKanriUserId As String, ByRef returnValue As Long) As Boolean
        ' Mirrors GetUsedKokyakuCdCount, but the count query receives only the issued ID and no
        ' licence ID.
        Try

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")

            ' データアクセサ
            Using accessor As New DataAccessor(ActiveKanriInfo)

                Dim result As IDataAccessResult
                Dim dataSet As DataSet

                ' ユーザーＩＤの重複チェックを行う
                result = accessor.ExecuteQuery("UTL2WC020602B", _
                                               New String() {"SeqKanriUserId"}, _
                                               New Object() {seqKanriUserId})

                ' A query failure is reported, not treated as a zero count.
                If (result.ResultCode <> 0) Then
                    Throw New Exception(result.ErrorMessage)
                End If

                dataSet = result.DataSet
                If ((dataSet Is Nothing) OrElse (dataSet.Tables.Count <> 1)) Then
                    Throw New Exception("システムエラー")
                End If

                ' The count must come back as exactly one row.
                Select Case dataSet.Tables(0).Rows.Count

                    Case 1

                        ' A missing value falls back to "0". The caller accepts the issued ID only
                        ' when this count is 0.
                        returnValue = CType(StringUtil.nvl(dataSet.Tables(0), 0, "user_id_count", "0"), Long)

                    Case Else
                        ' ログ出力
                        Throw New Exception("取得件数エラー")

                End Select
            End Using

            ' True says the count was read; returnValue holds the number of existing uses.
            Return True

        Catch ex As Exception
            ' ログ出力
            LogError("発番した管理用ユーザーＩＤの重複チェックエラー：予期しない例外エラーが発生しました。【メソッド】" + MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)

            ' The caller throws its duplicate-check failure when this returns False.
            Return False
        Finally

            'ログ出力
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")

        End Try
    End Function

#End Region

End Class
