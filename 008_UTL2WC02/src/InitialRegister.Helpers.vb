' Provides the dialog's data-access wrappers, the license-file writer, and string, config and date
' helpers. Each data method builds a DataAccessor from ActiveKanriInfo, runs one named query and
' checks its result code and row shape. Several methods first point the "kaisha_siteaddress" entry
' of ActiveKanriInfo at a site and then blank it again, so that shared entry decides which site
' each accessor works against. The sequence methods report failure as False, while the mobile
' count, update and delete methods log and rethrow. The date helpers form a chain:
' ChristianYear2JapaneseCalender and IsJapaneseCalender call IsChristianYear, which calls
' ChangeDelimiter, which calls DateParseExact.
Imports System.Text.RegularExpressions

Partial Public Class InitialRegister
    Inherits SuperDialog

#Region " インスタンス変数"

#End Region

#Region " URLハイパーリンクに使用する機能プロジェクトから持ってきたメソッド群"

#Region " WC02 DAC から持ってきたメソッド"

    ''' <summary>
    ''' 管理用グループＩＤ発番
    ''' </summary>
    ''' <param name="returnValue">発番した管理用グループＩＤ</param>
    ''' <returns>処理の成否</returns>
    Private Function GetSeqKanriGroupId(ByRef returnValue As String) As Boolean

        ' Issues one managed group ID by running query UTL2WC020605 and returns it through
        ' returnValue. A nonzero result code, a wrong table or row count, or an empty value is
        ' turned into an exception, logged by the outer Catch and reported as False. Callers must
        ' therefore check the Boolean before using returnValue.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")
            Dim ds As DataSet
            Dim dao As DataAccessor
            Dim resultInfo As IDataAccessResult

            ' The accessor is built from ActiveKanriInfo as it stands at this moment. The inner
            ' Finally disposes it whether or not the query succeeds.
            dao = New DataAccessor(ActiveKanriInfo)

            Try

                resultInfo = dao.ExecuteQuery("UTL2WC020605")

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

                ds = resultInfo.DataSet

                ' The query must return exactly one table with exactly one row, so zero rows and
                ' several rows both fail. The count methods below differ: they accept zero rows as
                ' a count of 0.
                If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                    Throw New Exception("システムエラー")
                ElseIf ds.Tables(0).Rows.Count <> 1 Then
                    Throw New Exception("取得件数エラー")
                End If

                returnValue = StringUtil.nvl(ds.Tables(0), 0, "seq_kanri_group_id", String.Empty)

                ' An empty string is both the fallback for a missing or NULL column and the
                ' failure signal, so a NULL sequence ends in False rather than in an empty ID.
                If returnValue = String.Empty Then
                    Throw New Exception("取得結果が NULL or 空")
                End If


            Finally
                If Not dao Is Nothing Then
                    dao.Dispose()
                End If
            End Try

        Catch ex As Exception
            LogError("管理用グループＩＤ発番エラー：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            ' returnValue is not cleared on failure. It keeps the caller's original value, or an
            ' empty string if the empty-value check was what threw.
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        ' Reached only when the inner block completed without throwing.
        Return True
    End Function

    ''' <summary>
    ''' コミュニケーショングループＩＤ発番
    ''' </summary>
    ''' <param name="returnValue">発番したコミュニケーショングループＩＤ配列</param>
    ''' <returns>処理の成否</returns>
    Private Function GetSeqCommGroupId(ByRef returnValue As String()) As Boolean

        ' Issues two communication group IDs from a single row of query UTL2WC020608 and writes
        ' them into slots 0 and 1 of the caller's array. The array must already exist with at
        ' least two elements. Otherwise the indexing throws, is logged, and the method returns
        ' False.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")
            Dim ds As DataSet
            Dim dao As DataAccessor
            Dim resultInfo As IDataAccessResult

            dao = New DataAccessor(ActiveKanriInfo)

            Try

                resultInfo = dao.ExecuteQuery("UTL2WC020608")

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

                ds = resultInfo.DataSet
                If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                    Throw New Exception("システムエラー")
                ElseIf ds.Tables(0).Rows.Count <> 1 Then
                    Throw New Exception("取得件数エラー")
                End If


                returnValue(0) = StringUtil.nvl(ds.Tables(0), 0, "seq_communication_group_id1", String.Empty)
                returnValue(1) = StringUtil.nvl(ds.Tables(0), 0, "seq_communication_group_id2", String.Empty)
                ' Both IDs must be non-empty. If only the second is empty, slot 0 already holds a
                ' value when False is returned.
                If returnValue(0) = String.Empty OrElse returnValue(1) = String.Empty Then
                    Throw New Exception("取得結果が NULL or 空")
                End If

            Finally
                If Not dao Is Nothing Then
                    dao.Dispose()
                End If
            End Try

        Catch ex As Exception
            LogError("コミュニケーショングループＩＤ発番エラー：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

#End Region

#Region " WC08 DAC から持ってきたメソッド"

    ''' <summary>
    ''' 対象会社のモバイルユーザー数取得
    ''' </summary>
    Private Function GetCountRegMobileUser_Kaisha(ByVal strKokyakuCd As String, ByRef returnValue As Integer) As Boolean

        ' Counts the mobile users registered for one company code. Failures are logged and
        ' rethrown rather than turned into False, so True is the only value this method returns
        ' and callers must handle exceptions instead.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            ' The site address must be set before the DataAccessor is constructed, because the
            ' accessor is created from ActiveKanriInfo. Here it points the query at the
            ' mobileDomain value read from configuration.
            ActiveKanriInfo("kaisha_siteaddress") = SuperForm.getConfigStr("mobileDomain")

            Dim ds As DataSet
            Dim dao As DataAccessor
            Dim resultInfo As IDataAccessResult

            dao = New DataAccessor(ActiveKanriInfo)

            Try

                ' The code is trimmed before binding, so a space-padded code matches its trimmed
                ' form.
                resultInfo = dao.ExecuteQuery("UTL2WC020901M", _
                                                   New String() {"kokyaku_cd"}, _
                                                   New Object() {strKokyakuCd.Trim()})

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

                ds = resultInfo.DataSet

                If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                    Throw New Exception("システムエラー")

                ElseIf ds.Tables(0).Rows.Count = 0 Then
                    ' No rows means no registered users, so zero is returned rather than an error.
                    returnValue = 0

                Else
                    ' A NULL count falls back to "0". A non-numeric value makes CType throw, which
                    ' reaches the Catch and is rethrown.
                    returnValue = CType(StringUtil.nvl(ds.Tables(0), 0, "user_count", "0"), Integer)
                End If

            Finally
                If Not dao Is Nothing Then
                    dao.Dispose()
                End If
            End Try

            ' Blanks the site address so later accessors built from ActiveKanriInfo do not inherit
            ' the mobile domain. This line runs only when nothing above threw.
            ActiveKanriInfo("kaisha_siteaddress") = ""

        Catch ex As Exception
            LogError("対象会社のモバイルユーザー数取得：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Throw ex
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 顧客に所属する全社の登録済みモバイルユーザー数取得
    ''' </summary>
    Private Function GetCountRegMobileUser_Kokyaku(ByVal strKokyakuId As String, ByRef returnValue As Integer) As Boolean

        ' Follows the same flow as the company count, but is keyed by customer ID and reads
        ' user_count_all from query UTL2WC020902M. The ID is bound as given, without trimming.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            ActiveKanriInfo("kaisha_siteaddress") = SuperForm.getConfigStr("mobileDomain")

            Dim ds As DataSet
            Dim dao As DataAccessor
            Dim resultInfo As IDataAccessResult

            dao = New DataAccessor(ActiveKanriInfo)

            Try

                resultInfo = dao.ExecuteQuery("UTL2WC020902M", _
                                                   New String() {"kokyaku_id"}, _
                                                   New Object() {strKokyakuId})

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

                ds = resultInfo.DataSet

                If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                    Throw New Exception("システムエラー")

                ElseIf ds.Tables(0).Rows.Count = 0 Then
                    ' A customer with no rows is reported as 0 users.
                    returnValue = 0

                Else
                    returnValue = CType(StringUtil.nvl(ds.Tables(0), 0, "user_count_all", "0"), Integer)
                End If

            Finally
                If Not dao Is Nothing Then
                    dao.Dispose()
                End If
            End Try

            ActiveKanriInfo("kaisha_siteaddress") = ""

        Catch ex As Exception
            LogError("顧客に所属する全社の登録済みモバイルユーザー数取得：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Throw ex
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' 顧客の購入済モバイルユーザー人数枠ライセンス数取得
    ''' </summary>
    Private Function GetCountMobileUserLicense(ByVal strKokyakuId As String, ByRef returnValue As Integer) As Boolean

        ' Reads riyou_kosuu_limit for a customer ID via query UTL2WC020903. It does not set
        ' kaisha_siteaddress, so the query runs against whatever site ActiveKanriInfo currently
        ' names. That entry is blank after any of the site-switching methods here has completed
        ' normally.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            Dim ds As DataSet
            Dim dao As DataAccessor
            Dim resultInfo As IDataAccessResult

            dao = New DataAccessor(ActiveKanriInfo)

            Try

                resultInfo = dao.ExecuteQuery("UTL2WC020903", _
                                                   New String() {"kokyaku_id"}, _
                                                   New Object() {strKokyakuId})

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

                ds = resultInfo.DataSet

                If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                    Throw New Exception("システムエラー")

                ElseIf ds.Tables(0).Rows.Count = 0 Then
                    ' A customer with no row is reported as a limit of 0.
                    returnValue = 0

                Else
                    returnValue = CType(StringUtil.nvl(ds.Tables(0), 0, "riyou_kosuu_limit", "0"), Integer)
                End If

            Finally
                If Not dao Is Nothing Then
                    dao.Dispose()
                End If
            End Try

        Catch ex As Exception
            LogError("顧客の購入済モバイルユーザー人数枠ライセンス数取得：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Throw ex
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' モバイル基本情報更新
    ''' </summary>
    Private Function UpdateMobileBaseInf(ByVal strKokyakuId As String, _
                               ByVal strKokyakuCd As String, _
                               ByVal strUserId As String) As Boolean

        ' Writes the mobile base record through UTL2WC021001M against the mobile domain. The
        ' trimmed customer code is bound twice, as kokyaku_cd and as root_kokyaku_cd. The customer
        ' ID is bound as root_kokyaku_id, and NowScreenId is recorded as app_id. Errors are logged
        ' and rethrown.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")


            ActiveKanriInfo("kaisha_siteaddress") = SuperForm.getConfigStr("mobileDomain")

            Dim dao As DataAccessor
            Dim resultInfo As IDataAccessResult

            dao = New DataAccessor(ActiveKanriInfo)

            Try

                resultInfo = dao.ExecuteNonQuery("UTL2WC021001M", _
                                                 New String() {"kokyaku_cd", "root_kokyaku_id", "root_kokyaku_cd", "user_id", "app_id"}, _
                                                 New Object() {strKokyakuCd.Trim(), strKokyakuId, strKokyakuCd.Trim(), strUserId, NowScreenId})

                ' Only the result code is checked, since a non-query returns no data set to
                ' validate.
                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

            Finally
                If Not dao Is Nothing Then
                    dao.Dispose()
                End If
            End Try

            ActiveKanriInfo("kaisha_siteaddress") = ""

        Catch ex As Exception
            LogError("モバイル基本情報更新：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Throw ex
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

    ''' <summary>
    ''' モバイル情報削除
    ''' </summary>
    Private Function DeleteMobileInfAll(ByVal strKokyakuCd As String) As Boolean

        ' Deletes mobile data for one customer code in two steps against two sites: first
        ' UTL2WC021002M on the mobile domain, then UTL2WC021003 on the company site. The steps run
        ' in that order, and the second is not attempted if the first throws.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            Dim resultInfo As IDataAccessResult

            ' 顧客サイトに対する操作
            ActiveKanriInfo("kaisha_siteaddress") = SuperForm.getConfigStr("mobileDomain")
            ' Using disposes this accessor before the site address is switched, so each accessor
            ' sees only the site that was set when it was built.
            Using dao As New DataAccessor(ActiveKanriInfo)

                resultInfo = dao.ExecuteNonQuery("UTL2WC021002M", _
                                                 New String() {"kokyaku_cd"}, _
                                                 New Object() {strKokyakuCd.Trim()})

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

            End Using

            ' 会社サイトに対する操作
            setAnyKaishaSite(ActiveKanriInfo, strKokyakuCd.Trim())
            ' setAnyKaishaSite runs first with ActiveKanriInfo and the trimmed code.
            ' _kaisha_siteAddress is then copied into the site key, so the accessor below is built
            ' only after both steps.
            ActiveKanriInfo("kaisha_siteaddress") = _kaisha_siteAddress
            Using dao As New DataAccessor(ActiveKanriInfo)

                resultInfo = dao.ExecuteNonQuery("UTL2WC021003", _
                                                 New String() {"kokyaku_cd"}, _
                                                 New Object() {strKokyakuCd.Trim()})

                If resultInfo.ResultCode <> 0 Then
                    Throw New Exception(resultInfo.ErrorMessage)
                End If

            End Using

            ' Blanked as in the other methods; reached only when both deletes succeeded.
            ActiveKanriInfo("kaisha_siteaddress") = ""

        Catch ex As Exception
            LogError("モバイル情報削除：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Throw ex
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

#End Region

#End Region

#Region " WC02 DAC から持ってきたメソッド"

    ''' <summary>
    ''' ライセンスファイル生成
    ''' </summary>
    Private Function MakeLicencdFile() As Boolean

        ' Writes HashId as a single line to LicenceFilePath after confirming that the shared
        ' application-data directory exists. Every failure path logs, shows message UTL_E20021 or
        ' UTL_E20003 under the title 初期登録, and returns False. No exception leaves this method.
        Dim strCmnAppDataDir As String = String.Empty
        Dim strCmnAppDataDirPath As String = String.Empty
        Dim strCmnAppLicenceFilePath As String = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            ' ライセンスファイル生成先 全ユーザー共通データ格納ディレクトリパスの生成
            strCmnAppDataDirPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

            ' ライセンスファイル格納ディレクトリ名取得
            If GetAppSettings("CmnAppDataDir", strCmnAppDataDir) = False Then
                LogError("全ユーザー共通データ格納ディレクトリ名取得：失敗")
                SuperForm.messageTitle("UTL_E20021", _
                             "初期登録", _
                             New String() {"全ユーザー共通データ格納ディレクトリ名"})
                Return False
            End If
            ' The setting is appended without a separator being inserted, so it must carry its own
            ' leading path separator to name a folder under CommonApplicationData.
            strCmnAppDataDirPath &= strCmnAppDataDir

            ' 全ユーザー共通データ格納ディレクトリが存在するか?
            If Not IO.Directory.Exists(strCmnAppDataDirPath) Then
                ' Reached when the combined path does not exist. The directory is not created
                ' here, so it must already be present.
                LogError("全ユーザー共通データ格納ディレクトリパス取得：失敗")
                SuperForm.messageTitle("UTL_E20021", _
                             "初期登録", _
                             New String() {"全ユーザー共通データ格納ディレクトリパス"})
                Return False
            End If

            ' File.CreateText creates or overwrites the file, so an existing license file is
            ' replaced, not appended to.
            Using defWriter As System.IO.StreamWriter = System.IO.File.CreateText(LicenceFilePath)

                Try
                    ' ライセンスファイル書込み
                    defWriter.WriteLine(HashId)

                    LogInfo("ライセンスファイル作成：成功")

                Catch ex As Exception
                    LogError("ライセンスファイル作成：失敗：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
                    SuperForm.messageTitle("UTL_E20003", _
                                 "初期登録", _
                                 New String() {})
                    ' Returning inside the Using still runs the inner Finally and disposes the
                    ' writer.
                    Return False

                Finally
                    defWriter.Close()
                End Try

            End Using

        Catch ex As Exception
            LogError("ライセンスファイル作成時エラー：予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            SuperForm.messageTitle("UTL_E20003", _
                         "初期登録", _
                         New String() {})
            Return False

        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        Return True
    End Function

#End Region

#Region " WC00 DAC から持ってきたメソッド"

#Region " 型チェック"

    ''' <summary>
    ''' 型チェック
    ''' </summary>
    ''' <param name="inputValue">チェック対象文字列</param>
    ''' <param name="checkCondition">チェックタイプ</param>
    ''' <param name="checkLength">チェック文字列の文字数</param>
    ''' <returns>判定結果　True:正常/False:不正
    ''' </returns>
    Private Function IsValidPattern(ByVal inputValue As String, _
                                    ByVal checkCondition As ValidateType, _
                                    Optional ByVal checkLength As Integer = 0) As Boolean

        ' Checks run in this order: null or empty fails, then an exact length when checkLength is
        ' nonzero, then the rule for checkCondition. The regex kinds set strPattern and fall
        ' through to the single match at the end. The date and time kinds return directly from
        ' TryParseExact, and unknown kinds fail. Exceptions are logged and reported as False.
        Dim strPattern As String
        strPattern = String.Empty

        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            ' 入力文字列がNull,空の場合、エラー
            If String.IsNullOrEmpty(inputValue) Then
                Return False
            End If
            ' 入力文字列の文字数がチェック文字列長と
            ' 一致しない場合、エラー
            If Not (checkLength = 0) Then
                ' Length counts UTF-16 characters, so checkLength 4 accepts four wide or four
                ' narrow characters alike. A value of 0 disables this check.
                If Not inputValue.Length = checkLength Then
                    Return False
                End If
            End If
            ' パターンマッチング対象のチェック条件別
            Select Case checkCondition
                ' 半角数字チェック
                Case ValidateType.Numeric
                    strPattern = "^[0-9]+$"
                    ' 半角英数字チェック
                Case ValidateType.NarrowAlphaNumeric
                    strPattern = "^[a-zA-Z0-9]+$"
                    ' 全角チェック
                Case ValidateType.Wide
                    ' Rejects any ASCII printable character from space to tilde and any half-width
                    ' katakana in U+FF61–U+FF9F. Only text made entirely of characters outside
                    ' both ranges passes.
                    strPattern = "^[^ -~｡-ﾟ]+$"
                    ' 記号排除文字チェック
                Case ValidateType.WideNarrow
                    ' The doubled quote is the VB escape inside a string literal. The regex
                    ' therefore excludes apostrophe, double quote, <, >, colon and semicolon, and
                    ' every other character, including spaces, passes.
                    strPattern = "^[^'\""<>:;]+$"
                    ' 半角カナチェック
                Case ValidateType.NarrowKana
                    strPattern = "^[\uff61-\uff9f]+$"
                    ' 日付チェック
                Case ValidateType.Date
                    ' With a null provider the current culture applies, and / and : in the format
                    ' stand for that culture's separators. The format is exact, so a month or day
                    ' written with one digit fails.
                    Return DateTime.TryParseExact(inputValue, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, Nothing)
                    ' 時刻チェック
                Case ValidateType.Time
                    Return DateTime.TryParseExact(inputValue, "HH:mm:ss", Nothing, Globalization.DateTimeStyles.None, Nothing)
                    ' 日時チェック
                Case ValidateType.DateTime
                    Return DateTime.TryParseExact(inputValue, "yyyy/MM/dd HH:mm:ss", Nothing, Globalization.DateTimeStyles.None, Nothing)
                Case Else
                    Return False
            End Select

            ' The ^ and $ anchors with + require every character to match and at least one
            ' character to be present.
            Return Regex.IsMatch(inputValue, strPattern)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

    End Function

#End Region

#Region " コンフィグファイルIO"

    ''' <summary>
    ''' 設定ファイルから指定されたキーの設定を求める
    ''' </summary>
    ''' <param name="key">キー(設定項目)</param>
    ''' <param name="value">キーの設定値(出力)</param>
    ''' <returns>True:設定値の取得OK,False:設定値の取得NG</returns>
    ''' <remarks>
    ''' Dim value As String
    ''' Dim ret As Boolean = GetAppSettings("CmnAppDataDir", value)
    ''' IF ( ret )
    ''' 設定値の取得成功時の処理
    ''' ELSE 
    ''' 設定値の取得失敗時の処理
    ''' END IF 
    ''' </remarks>
    Private Function GetAppSettings(ByVal key As String, ByRef value As String) As Boolean

        ' Returns False, with value set to an empty string, when the key is absent or its setting
        ' is empty. The thrown exception only routes that case to the shared log line.
        Try
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：開始")

            ' アプリケーション設定ファイルからKeyに対応する設定パラメータを取得する
            value = Configuration.ConfigurationManager.AppSettings(key)

            ' Keyに対応する設定パラメータが取得できない場合、エラー
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
                Throw New Exception("コンフィグファイルからの取得失敗：" + key)
            End If

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
            Return False
        Finally
            LogDebug(System.Reflection.MethodBase.GetCurrentMethod.Name + "：終了")
        End Try

        ' 処理結果返却
        Return True

    End Function

#End Region

#Region " 文字列系 "

    ''' <summary>
    ''' 改行コード整形
    ''' </summary>
    ''' <param name="str">整形対象文字列</param>
    ''' <returns>整形後文字列</returns>
    ''' <remarks>改行文字がLFまたはCRのみの箇所を
    '''          CRLFへ整形する
    ''' </remarks>
    Private Function formatCrLf(ByVal str As String) As String
        ' Walks the buffer in place. A bare LF becomes CR then LF; a CR gets an LF inserted after
        ' it unless one already follows; an existing CRLF is stepped over intact. For example,
        ' "a\nb\rc" becomes "a\r\nb\r\nc".
        If str Is Nothing OrElse str.Length = 0 Then Return String.Empty
        Dim sb As New System.Text.StringBuilder(str)
        ' i starts at 0 through VB default initialisation.
        Dim i As Integer
        Do While i < sb.Length
            Select Case sb.Chars(i)
                Case ControlChars.Lf
                    sb.Chars(i) = ControlChars.Cr
                    ' After the LF is overwritten with CR, a new LF is inserted right after it.
                    ' The jump to nextLoop then advances past that inserted LF so it is not
                    ' processed again.
                    i += 1
                    sb.Insert(i, ControlChars.Lf)
                    GoTo nextLoop
                Case ControlChars.Cr
                    'Do Nothing
                Case Else
                    GoTo nextLoop
            End Select
            ' Moves to the character after the CR. At the end of the buffer, or before any
            ' character other than LF, the missing LF is inserted. nextLoop then steps over that
            ' LF.
            i += 1
            If (sb.Length <= i) OrElse (sb.Chars(i) <> ControlChars.Lf) Then
                sb.Insert(i, ControlChars.Lf)
            End If
nextLoop:
            i += 1
        Loop
        Return sb.ToString()
    End Function

#End Region

#Region " 日付処理 "

    ''' <summary>
    ''' 日付書式変換
    ''' </summary>
    ''' <remarks>西暦のみ</remarks>
    Private Function ChangeDelimiter(ByVal pstrDate As String, _
                                     Optional ByVal pstrDelimiter As String = "/") As String
        ' Normalises a Gregorian date string to yyyy/MM/dd with pstrDelimiter as separator, or
        ' returns an empty string when it cannot. Hyphens, dots and slashes become the delimiter.
        ' A six- or eight-character string without separators is split 2/2/2 or 4/2/2. Eight exact
        ' formats are then tried, four-digit years before two-digit ones, and the first success
        ' wins.
        Dim strReturnVal As String = ""
        Dim strSrcVal As String = pstrDate
        Dim strDestFormat As String = "yyyy" + pstrDelimiter + "MM" + pstrDelimiter + "dd"

        Try
            If (IsNullStr(strSrcVal)) Then
                Exit Try
            End If

            ' 数字のみで指定されている場合
            strSrcVal = strSrcVal.Replace("-", pstrDelimiter)
            strSrcVal = strSrcVal.Replace(".", pstrDelimiter)
            strSrcVal = strSrcVal.Replace("/", pstrDelimiter)
            Select Case strSrcVal.Length
                Case 6  ' yyMMdd  -> yy/MM/dd
                    If strSrcVal.IndexOf(pstrDelimiter, 0) = -1 Then
                        strSrcVal = ""
                        ' The pieces are cut from the original pstrDate and joined with a literal
                        ' /, independent of pstrDelimiter.
                        strSrcVal = pstrDate.Substring(0, 2)
                        strSrcVal += "/"
                        strSrcVal += pstrDate.Substring(2, 2)
                        strSrcVal += "/"
                        strSrcVal += pstrDate.Substring(4, 2)
                    End If

                Case 8  ' yyyyMMdd -> yyyy/MM/dd
                    If strSrcVal.IndexOf(pstrDelimiter, 0) = -1 Then
                        strSrcVal = ""
                        strSrcVal = pstrDate.Substring(0, 4)
                        strSrcVal += "/"
                        strSrcVal += pstrDate.Substring(4, 2)
                        strSrcVal += "/"
                        strSrcVal += pstrDate.Substring(6, 2)
                    End If
            End Select

            ' 西暦形式でない場合、処理終了
            If Not strSrcVal.IndexOf(pstrDelimiter, 0) <> -1 Then
                ' Input that still has no separator, such as a digit run whose length is neither 6
                ' nor 8, is not treated as Gregorian and yields an empty string.
                Exit Try
            End If

            ' yyyy/MM/dd で変換
            If strReturnVal.Length = 0 Then
                ' DateParseExact returns empty on failure, and each later attempt runs only while
                ' the result is still empty. Every failed attempt is logged by DateParseExact.
                ' Parsing uses ja-JP, so two-digit years follow that culture's century rule.
                strReturnVal = DateParseExact(strSrcVal, "yyyy/MM/dd", strDestFormat)
            End If
            ' yyyy/MM/d で変換
            If strReturnVal.Length = 0 Then
                strReturnVal = DateParseExact(strSrcVal, "yyyy/MM/d", strDestFormat)
            End If
            ' yyyy/M/dd で変換
            If strReturnVal.Length = 0 Then
                strReturnVal = DateParseExact(strSrcVal, "yyyy/M/dd", strDestFormat)
            End If
            ' yyyy/M/d で変換
            If strReturnVal.Length = 0 Then
                strReturnVal = DateParseExact(strSrcVal, "yyyy/M/d", strDestFormat)
            End If
            ' yy/MM/dd で変換
            If strReturnVal.Length = 0 Then
                ' The two-digit-year formats come last, so an eight-digit input split 4/2/2 is
                ' read with its four-digit year first.
                strReturnVal = DateParseExact(strSrcVal, "yy/MM/dd", strDestFormat)
            End If
            ' yy/MM/d で変換
            If strReturnVal.Length = 0 Then
                strReturnVal = DateParseExact(strSrcVal, "yy/MM/d", strDestFormat)
            End If
            ' yy/M/dd で変換
            If strReturnVal.Length = 0 Then
                strReturnVal = DateParseExact(strSrcVal, "yy/M/dd", strDestFormat)
            End If
            ' yy/M/d で変換
            If strReturnVal.Length = 0 Then
                strReturnVal = DateParseExact(strSrcVal, "yy/M/d", strDestFormat)
            End If
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try
        Return strReturnVal
    End Function

    ''' <summary>
    ''' NULL・空文字チェック
    ''' </summary>
    Private Function IsNullStr(ByVal pstrChkValue As String) As Boolean
        ' True for Nothing or an empty string, False otherwise, so whitespace-only text counts as
        ' non-empty. The result starts as True, so each early exit reports the value as null.
        Dim blnReturn As Boolean = True

        Try
            If (pstrChkValue Is Nothing) Then
                Exit Try
            End If

            If (String.IsNullOrEmpty(pstrChkValue)) Then
                Exit Try
            End If

            If (pstrChkValue.Length = 0) Then
                Exit Try
            End If

            blnReturn = False
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try
        Return blnReturn
    End Function

    ''' <summary>
    ''' 文字列右側特定文字追加
    ''' </summary>
    Public Function PadRight(ByVal pstrValue As String, _
                             ByVal pstrChar As String, _
                             ByVal pintLength As Integer) As String

        ' Returns pstrValue unchanged when it or pstrChar is null or empty. pstrChar must be
        ' exactly one character, since Char.Parse throws otherwise and the Catch keeps the
        ' original value. A negative length also throws and keeps the original, and a length at or
        ' below the current one leaves the string as it is.
        Dim strRet As String = ""
        Try
            strRet = pstrValue
            ' チェック処理（このメソッドの引数チェック処理ではない）
            If (IsNullStr(pstrValue)) Then
                Exit Try
            End If

            If (IsNullStr(pstrChar)) Then
                Exit Try
            End If

            strRet = pstrValue.PadRight(pintLength, Char.Parse(pstrChar))
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' 文字列左側特定文字追加
    ''' </summary>
    Public Function PadLeft(ByVal pstrValue As String, _
                            ByVal pstrChar As String, _
                            ByVal pintLength As Integer) As String

        ' Follows the same rules as PadRight but pads on the left; for example, PadLeft("42", "*",
        ' 5) gives "***42".
        Dim strRet As String = ""
        Try
            strRet = pstrValue
            ' チェック処理（このメソッドの引数チェック処理ではない）
            If (IsNullStr(pstrValue)) Then
                Exit Try
            End If

            If (IsNullStr(pstrChar)) Then
                Exit Try
            End If

            strRet = pstrValue.PadLeft(pintLength, Char.Parse(pstrChar))
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try

        Return strRet
    End Function

    ''' <summary>
    ''' 文字列左側ゼロ追加
    ''' </summary>
    Public Function PadZero(ByVal pstrValue As String, _
                            ByVal pintLength As Integer) As String
        ' PadZero("42", 5) gives "00042". An empty input stays empty rather than becoming zeros,
        ' because PadLeft skips padding for empty values.
        Return PadLeft(pstrValue, "0", pintLength)
    End Function

#Region " Date.ParseExact"
    ''' <summary>
    ''' 日付変換(Date.ParseExact　西暦)
    ''' </summary>
    Private Function DateParseExact(ByVal pstrDate As String, _
                                    ByVal pstrChkFormatStr As String, _
                                    ByVal pstrRetFormatStr As String) As String

        ' Returns the date re-formatted with pstrRetFormatStr, or an empty string when the text
        ' does not match pstrChkFormatStr exactly. The ja-JP culture fixes the separators and
        ' calendar, and each mismatch is logged.
        Dim strReturnVal As String = ""
        Try
            strReturnVal = DateTime.ParseExact(pstrDate, pstrChkFormatStr, _
                                               New System.Globalization.CultureInfo("ja-JP")).ToString(pstrRetFormatStr)
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try

        Return strReturnVal
    End Function

    ''' <summary>
    ''' 日付変換(Date.ParseExact　日付)
    ''' </summary>
    Private Function DateParseExact(ByVal pstrDate As String, _
                                    ByVal pstrChkFormatStr As String, _
                                    ByVal pstrRetFormatStr As String, _
                                    ByVal culture As System.Globalization.CultureInfo) As String

        ' Same as the overload above but with a caller-supplied culture. IsJapaneseCalender uses
        ' it because the culture's calendar must be JapaneseCalendar there.
        Dim strReturnVal As String = ""
        Try
            strReturnVal = DateTime.ParseExact(pstrDate, pstrChkFormatStr, _
                                               culture).ToString(pstrRetFormatStr)
        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try

        Return strReturnVal
    End Function
#End Region


    ''' <summary>
    ''' 日付チェック(西暦)
    ''' </summary>
    ''' <returns>
    ''' True - 西暦形式
    ''' False - 西暦形式以外
    ''' </returns>
    Public Function IsChristianYear(ByVal pstrDate As String) As Boolean
        ' True exactly when ChangeDelimiter with the default / separator produces a non-empty
        ' result, so any input ChangeDelimiter accepts counts as Gregorian.
        Dim blnReturn As Boolean = False
        Try
            If (ChangeDelimiter(pstrDate).Length = 0) Then
                Exit Try
            End If
            blnReturn = True

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        End Try
        Return blnReturn
    End Function

    ''' <summary>
    ''' 日付チェック(和暦)
    ''' </summary>
    ''' <returns>
    ''' False - 西暦形式
    ''' True - 和暦形式
    ''' </returns>
    Public Function IsJapaneseCalender(ByVal pstrDate As String) As Boolean
        ' Returns False for anything IsChristianYear accepts. Otherwise it rewrites the text into
        ' an era name followed by a slash-separated date and tries four exact formats with a
        ' Japanese-calendar culture. True means one of those formats parsed.
        Dim blnReturn As Boolean = False
        Dim strSrcVal As String = pstrDate
        Dim strReturnVal As String = ""
        Dim strDestFormat As String = "yyyy/MM/dd"
        Dim cultureTemp As System.Globalization.CultureInfo = Nothing
        Try
            ' 西暦形式ならば FALSE を返す
            If (IsChristianYear(strSrcVal)) Then
                Exit Try
            End If
            ' 区切り文字を / に変換
            strSrcVal = strSrcVal.Replace("明治", "M")
            strSrcVal = strSrcVal.Replace("大正", "T")
            strSrcVal = strSrcVal.Replace("昭和", "S")
            strSrcVal = strSrcVal.Replace("平成", "H")
            ' Full era names are replaced before the single-kanji abbreviations; in the reverse
            ' order 明治 would turn into M治. Both spellings end up as the same Latin letter.
            strSrcVal = strSrcVal.Replace("明", "M")
            strSrcVal = strSrcVal.Replace("大", "T")
            strSrcVal = strSrcVal.Replace("昭", "S")
            strSrcVal = strSrcVal.Replace("平", "H")

            ' 年 and 月 become separators and 日 is dropped, so kanji-delimited input reaches the
            ' same slash form as dotted or hyphenated input.
            strSrcVal = strSrcVal.Replace("年", "/")
            strSrcVal = strSrcVal.Replace("月", "/")
            strSrcVal = strSrcVal.Replace("日", "")
            strSrcVal = strSrcVal.Replace("-", "/")
            strSrcVal = strSrcVal.Replace(".", "/")

            ' The letters are expanded back to full era names, which the gg specifier matches
            ' under the Japanese calendar. Any uppercase M, T, S or H already present in the input
            ' is expanded as well.
            strSrcVal = strSrcVal.Replace("M", "明治")
            strSrcVal = strSrcVal.Replace("T", "大正")
            strSrcVal = strSrcVal.Replace("S", "昭和")
            strSrcVal = strSrcVal.Replace("H", "平成")

            ' ggyy/MM/dd で変換
            cultureTemp = New System.Globalization.CultureInfo("ja-JP", True)
            ' ja-JP uses the Gregorian calendar by default. The gg era specifier and the
            ' era-relative yy need JapaneseCalendar to be set here.
            cultureTemp.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

            If (strReturnVal.Length = 0) Then
                strReturnVal = DateParseExact(strSrcVal, "ggyy/MM/dd", strDestFormat, cultureTemp)
            End If
            ' ggyy/M/dd で変換
            If (strReturnVal.Length = 0) Then
                strReturnVal = DateParseExact(strSrcVal, "ggyy/M/dd", strDestFormat, cultureTemp)
            End If
            ' ggyy/MM/d で変換
            If (strReturnVal.Length = 0) Then
                strReturnVal = DateParseExact(strSrcVal, "ggyy/MM/d", strDestFormat, cultureTemp)
            End If
            ' ggyy/M/d で変換
            If (strReturnVal.Length = 0) Then
                strReturnVal = DateParseExact(strSrcVal, "ggyy/M/d", strDestFormat, cultureTemp)
            End If

            If (strReturnVal.Length <> 0) Then
                blnReturn = True
            End If

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        Finally
            cultureTemp = Nothing
        End Try
        Return blnReturn
    End Function

    ''' <summary>
    ''' 西暦→和暦変換
    ''' </summary>
    Public Function ChristianYear2JapaneseCalender(ByVal pstrDate As String) As String
        ' Converts a Gregorian date string to an era letter followed by era year/month/day. It
        ' returns empty for null input, for input IsChristianYear rejects, or for text IsDate
        ' rejects.
        Dim strReturnVal As String = ""
        Dim strCnvVal As String = ""
        Dim objJPCalender As System.Globalization.JapaneseCalendar = Nothing
        ' JapaneseCalendar.GetEra numbers eras from 1 for Meiji, so subtracting 1 indexes this
        ' array: 1→M, 2→T, 3→S, 4→H, 5→R.
        Dim strArrEra As String() = New String() {"M", "T", "S", "H", "R"}
        Dim strDelimiter As String = "/"
        Try
            If (IsNullStr(pstrDate)) Then
                Exit Try
            End If

            ' 西暦形式でなければ処理終了
            If Not (IsChristianYear(pstrDate)) Then
                Exit Try
            End If

            strCnvVal = ChangeDelimiter(pstrDate, strDelimiter)
            ' IsDate and Convert.ToDateTime parse with the current culture, unlike
            ' ChangeDelimiter, which parsed with ja-JP.
            If Not IsDate(strCnvVal) Then
                Exit Try
            End If
            objJPCalender = New System.Globalization.JapaneseCalendar
            ' 元号
            Dim strEra As String = strArrEra(objJPCalender.GetEra(Convert.ToDateTime(strCnvVal)) - 1)
            ' 年月日
            strReturnVal = ""
            strReturnVal = strEra
            ' Year and month come from the Japanese calendar and are padded to two digits, so the
            ' fifth year of an era in month 3 is written 05/03.
            strReturnVal &= objJPCalender.GetYear(Convert.ToDateTime(strCnvVal)).ToString("00")
            strReturnVal &= strDelimiter
            strReturnVal &= objJPCalender.GetMonth(Convert.ToDateTime(strCnvVal)).ToString("00")
            strReturnVal &= strDelimiter
            ' The day is taken as characters 8–9 of the normalised string, because ChangeDelimiter
            ' formats as yyyy/MM/dd with a two-digit month and day.
            strReturnVal &= strCnvVal.Substring(8, 2)

        Catch ex As Exception
            LogError("予期しない例外エラーが発生しました。【メソッド】" + System.Reflection.MethodBase.GetCurrentMethod.Name + "【エラーメッセージ】" + ex.Message + "【StackTrace】" + ex.StackTrace)
        Finally
            objJPCalender = Nothing
        End Try

        Return strReturnVal
    End Function


#End Region

#End Region

End Class
