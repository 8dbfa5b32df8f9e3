Imports System.Reflection

Imports UTL2LO03

Partial Public Class InitialRegister
    Inherits SuperDialog

#Region "1.処理概要：モバイル情報削除処理によるデータ削除フラグ付与後の使用人数枠数必要数チェックを行う"


    ' *****************************************************************************
    ' NAME        : CheckLimitMobileUserLicense
    ' Function    : private function
    ' Parameters  : ByVal strKokyakuId As String,ByVal strKokyakuCd As String
    ' Returns     : Integer
    ' *****************************************************************************
    Private Function CheckLimitMobileUserLicense(ByVal strKokyakuId As String, ByVal strKokyakuCd As String) As Integer
        ' Every branch below assigns ret, so the method only ever returns 1, 2 or 9; an exception
        ' is rethrown rather than turned into a return value.
        Dim ret As Integer = 0
        ' Starting at 0 matters: if the company lookup leaves this value at 0, the limit check
        ' below is skipped and the method returns 1.
        Dim kaishaMobileUserNinzu As Integer = 0
        ' The lookups and the user prompt share one Try. Any exception that escapes them reaches
        ' the Catch below, is logged and is passed on.
        Try
            ' The company lookup gets strKokyakuCd trimmed, while strKokyakuId goes untrimmed to
            ' both customer-side lookups below. Surrounding spaces therefore matter for the ID but
            ' not for the code.
            LogDebug(MethodBase.GetCurrentMethod.Name + "：開始")
            '登録会社のモバイルユーザー使用可能数を取得
            GetCountRegMobileUser_Kaisha(strKokyakuCd.Trim, kaishaMobileUserNinzu)

            ' A company allowance of zero or below skips the limit check entirely and returns 1,
            ' so the customer allowance and the licence count are never read in that case.
            If kaishaMobileUserNinzu > 0 Then
                'ソフト使用_モバイルユーザー人数枠数登録済みの場合
                Dim kokyakuMobileUserNinzu As Integer = 0
                ' Both customer-side figures start at 0 like the company figure. The licence count
                ' ends up compared with the sum of the two allowances.
                Dim UseMobileUserNinzu As Integer = 0

                '現在登録中の顧客のモバイルユーザーライセンス数を取得
                GetCountRegMobileUser_Kokyaku(strKokyakuId, kokyakuMobileUserNinzu)
                'モバイルユーザーライセンス数を取得
                GetCountMobileUserLicense(strKokyakuId, UseMobileUserNinzu)
                ' UseMobileUserNinzu is compared with the company allowance plus the customer
                ' allowance combined, and reaching or passing that sum gives 1. For example, with
                ' a company allowance of 3 and a customer allowance of 2, a count of 5 or more
                ' returns 1, while a count of 4 asks the user.
                If UseMobileUserNinzu >= (kaishaMobileUserNinzu + kokyakuMobileUserNinzu) Then
                    'モバイルユーザー数が契約上の数を超えていないとき.
                    ret = 1
                Else
                    ' The question dialog runs only when the licence count is below the combined
                    ' allowance. Its answer alone decides between 2 and 9.
                    Dim result As Integer = SuperForm.messageTitle("MNT_Q00022", "初期登録") 'MNT_Q00022 6:はい
                    ' Any answer other than 6 is treated as cancel, including closing the dialog.
                    If result = 6 Then
                        '「モバイルユーザー数」が契約数を越えており削除を選択した場合
                        LogInfo("モバイルユーザー数上限チェックでモバイル情報削除操作")
                        ' This method deletes nothing itself. Returning 2 only reports that the
                        ' user chose deletion, and that choice is logged at info level.
                        ret = 2
                    Else
                        '「モバイルユーザー数」が契約数を越えておりキャンセルを選択した場合
                        LogInfo("モバイルユーザー数上限チェックでキャンセル操作")
                        ' 9 keeps a cancellation separate from 1, so a caller can tell a passed
                        ' limit check from a user who backed out.
                        ret = 9
                    End If
                End If
            Else
                'ソフト使用_モバイルユーザー人数枠数未登録の場合
                ret = 1
            End If
        Catch ex As Exception
            ' One error entry holds the step description, method name, exception message and stack
            ' trace, written before the exception goes to the caller.
            LogError("モバイルユーザーの人数枠ライセンス数の上限チェック時エラー" + "：予期しない例外エラーが発生しました。" _
                    + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                    + "【エラーメッセージ】" + ex.Message _
                    + "【StackTrace】" + ex.StackTrace)
            ' Unlike the Get and CanUse methods in this class, this method shows no message and
            ' passes the exception to the caller, so the caller must catch it.
            Throw ex
        Finally
            ' This Finally also runs when the exception is rethrown, so the end entry appears on
            ' both the normal and the failing path.
            LogDebug(MethodBase.GetCurrentMethod.Name + "：終了")
        End Try
        ' ret is set on every path that reaches this line, so the initial 0 is never returned; a
        ' failure leaves by exception instead.
        Return ret
    End Function

#End Region


    ''' <summary>
    ''' 端末管理ステータスの取得処理（UTL2WC020101）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="returnValue">[OUT]取得した端末管理ステータス</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetPcKanriStatus(ByVal targetPcLicenceId As String, ByRef returnValue As String) As Boolean
        ' Runs the named statement through a DataAccessor built on ActiveKanriInfo. It checks the
        ' result code, requires one table with one row, validates the column and copies the value
        ' out. Any failure thrown inside becomes a logged error, a message and False in the outer
        ' Catch.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            ' Clearing the result first means a caller that gets False always sees an empty
            ' string, never a value from an earlier call.
            returnValue = String.Empty
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020101", {"PcLicenceId"}, {targetPcLicenceId})
                    ' A non-zero ResultCode counts as failure. The accessor's ErrorMessage becomes
                    ' the exception text, so it reaches the error log through ex.Message.
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    ' Exactly one table with exactly one row is required; no match and duplicate
                    ' matches are both reported as errors rather than one being picked.
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        ' A missing DataSet and a result with zero or several tables both land
                        ' here, under the same generic text.
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("pc_kanri_status") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("pc_kanri_status").Equals(String.Empty) Then
                        ' A database null comes back from DataRow.Item as DBNull.Value. That value
                        ' passes both tests here, then makes the DirectCast below throw, which
                        ' ends in the same outer Catch.
                        Throw New Exception("端末管理ステータスが NULL or 空")
                    End If
                    '==========<入力された端末個別ライセンスＩＤの端末管理ステータスを取得>==========
                    returnValue = DirectCast(ds.Tables(0).Rows(0).Item("pc_kanri_status"), String)
                Catch ex As Exception
                    ' Rethrowing hands every inner failure, including the validation exceptions
                    ' above, to the outer Catch, where logging and the user message happen.
                    Throw ex
                Finally
                    ' This inner Finally runs before control reaches the outer Catch, so the
                    ' accessor is released before the error is logged and shown.
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            ' The log records the failing step by name. The dialog below shows only the item name,
            ' so the details stay in the log.
            LogError("端末管理ステータス取得エラー" + "：予期しない例外エラーが発生しました。" _
              + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
              + "【エラーメッセージ】" + ex.Message _
              + "【StackTrace】" + ex.StackTrace)
            ' Failures are shown to the user and turned into False here, so callers only check the
            ' return value and never see the exception.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"端末管理ステータス"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            ' Returning from the Catch still runs the Finally below, so the end debug entry is
            ' written on failure too.
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' Reached only when the Using block ended without an exception, so returnValue then holds
        ' a non-empty status string.
        Return True

    End Function

    ''' <summary>
    ''' 接続先顧客の顧客管理ステータスの取得処理（UTL2WC020102A）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="returnValue">[OUT]取得した顧客管理ステータス</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetKokyakuKanriStatus(ByVal targetPcLicenceId As String, ByRef returnValue As String) As Boolean
        ' Uses the same licence ID parameter and the same steps as the terminal status lookup.
        ' Only the statement UTL2WC020102A, the kokyaku_kanri_status column and the texts differ.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            ' Clearing the result first means a caller that gets False always sees an empty
            ' string.
            returnValue = String.Empty
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020102A", {"PcLicenceId"}, {targetPcLicenceId})
                    If result.ResultCode <> 0 Then
                        ' Carrying the accessor's message as the exception text lets the log show
                        ' why the statement failed.
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        ' Zero rows and several rows are rejected alike, because only a single row
                        ' gives one status to return.
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("kokyaku_kanri_status") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("kokyaku_kanri_status").Equals(String.Empty) Then
                        ' An empty status is a failure, so True always comes with a non-empty
                        ' string in returnValue.
                        Throw New Exception("顧客管理ステータスが NULL or 空")
                    End If
                    '==========<入力された端末個別ライセンスＩＤの顧客管理ステータスを取得>==========
                    returnValue = DirectCast(ds.Tables(0).Rows(0).Item("kokyaku_kanri_status"), String)
                Catch ex As Exception
                    ' Passes the failure to the outer Catch, after the Finally below has released
                    ' the accessor.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("顧客管理ステータス取得エラー" + "：予期しない例外エラーが発生しました。" _
              + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
              + "【エラーメッセージ】" + ex.Message _
              + "【StackTrace】" + ex.StackTrace)
            ' The string argument fills the placeholder in UTL_E20021, so the user sees which item
            ' could not be read.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"顧客管理ステータス"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' Reached only when no exception was raised inside the Using block.
        Return True

    End Function

    ''' <summary>
    ''' 顧客コード取得処理（UTL2WC020102B）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="returnValue">[OUT]取得した顧客コード</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetKokyakuCd(ByVal targetPcLicenceId As String, ByRef returnValue As String) As Boolean
        ' Reads the customer code for the licence ID through UTL2WC020102B. The code is returned
        ' as stored, without Trim, unlike the values in GetKokyakuTypeAndGroupId.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            ' Clearing the result first means a caller that gets False always sees an empty string
            ' rather than an earlier customer code.
            returnValue = String.Empty
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020102B", {"PcLicenceId"}, {targetPcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    ' Each structural check throws its own text, so the log tells a missing or
                    ' extra table apart from a wrong row count.
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("kokyaku_cd") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("kokyaku_cd").Equals(String.Empty) Then
                        ' Rejecting an empty code means True always carries a non-empty customer
                        ' code.
                        Throw New Exception("顧客コード取得が NULL or 空")
                    End If
                    '==========<取得した顧客コードを返す>==========
                    returnValue = DirectCast(ds.Tables(0).Rows(0).Item("kokyaku_cd"), String)
                Catch ex As Exception
                    ' All inner exceptions, including the three validation ones above, are handled
                    ' once in the outer Catch.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("顧客コード取得エラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            ' Like the other lookups, the failure is shown to the user here, so callers must not
            ' show a second message for the same False.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"顧客コード"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' Reached only after the code was copied into returnValue without any exception.
        Return True

    End Function

    ''' <summary>
    ''' 顧客種別、グループＩＤの取得処理（UTL2WC020103）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="returnValue">[OUT]取得した顧客種別（厳密）(0)、顧客種別（拡張）(1)、グループＩＤ(2)</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetKokyakuTypeAndGroupId(ByVal targetPcLicenceId As String, ByRef returnValue() As String) As Boolean
        ' Fills three slots from one row: the strict type, the extended type and the group ID.
        ' Only the first two must be non-empty for success.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            ' A new three-element array replaces whatever the caller passed in, so on failure the
            ' caller holds three empty strings rather than its old array.
            returnValue = {String.Empty, String.Empty, String.Empty}
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020103", {"PcLicenceId"}, {targetPcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        Throw New Exception("取得件数エラー")
                    Else
                        '==========<接続先顧客の顧客種別（厳密）とグループＩＤを返す>==========
                        returnValue(0) = StringUtil.nvl(ds.Tables(0), 0, "kokyaku_type_strictly", String.Empty).Trim
                        returnValue(1) = StringUtil.nvl(ds.Tables(0), 0, "kokyaku_type", String.Empty).Trim
                        ' The group ID is not validated below, so True can come with an empty
                        ' third element.
                        returnValue(2) = StringUtil.nvl(ds.Tables(0), 0, "group_id", String.Empty).Trim
                    End If
                    '==========<取得した顧客種別とグループＩＤを返す>==========
                    If returnValue(0) = String.Empty OrElse returnValue(1) = String.Empty Then
                        ' This check runs after the ElseIf chain on the trimmed values, so a type
                        ' made only of spaces is rejected like an empty one.
                        Throw New Exception("顧客種別が NULL or 空")
                    End If
                Catch ex As Exception
                    ' Rethrown to the outer Catch, where the caller's array keeps the three empty
                    ' strings set at the start.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("顧客種別・グループＩＤ取得エラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            ' The message names both items together, because one failure here covers the type and
            ' the group ID.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"顧客種別・グループＩＤ"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' On this path elements 0 and 1 are non-empty, while element 2 may still be empty.
        Return True

    End Function

    ''' <summary>
    ''' 顧客種別ごとの説明者用説明文言取得処理（UTL2WC020201）
    ''' </summary>
    ''' <param name="mongonId">[IN]取得対象の説明文言ＩＤ</param>
    ''' <param name="mongonKbn">[IN]取得対象の文言区分</param>
    ''' <param name="returnValue">[OUT]取得した顧客種別表示用説明文言</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetSetsumeiMongon(ByVal mongonId As String, ByVal mongonKbn As String, ByRef returnValue As String) As Boolean
        ' This lookup is keyed by a wording ID and a wording category, passed as two named
        ' parameters in matching order, rather than by the licence ID.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            ' Clearing the result first means a caller that gets False always sees an empty
            ' string.
            returnValue = String.Empty
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020201", {"MongonId", "MongonKbn"}, {mongonId, mongonKbn})
                    ' A failed statement is turned into an exception so it follows the same
                    ' logging path as the data checks.
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        ' Exactly one wording must match the ID and category pair; no match and
                        ' several matches both fail.
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("mongon_naiyou") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("mongon_naiyou").Equals(String.Empty) Then
                        ' The IDs are included in the text so that the log shows which wording
                        ' could not be found.
                        Throw New Exception("商品説明文言が NULL or 空 (mongonId=" + mongonId + ", mongonKbn=" + mongonKbn + ")")
                    End If
                    '==========<接続先顧客の種別に合った説明文言を返す>==========
                    returnValue = DirectCast(ds.Tables(0).Rows(0).Item("mongon_naiyou"), String)
                Catch ex As Exception
                    ' The exception, including the IDs in its text, goes to the outer Catch and
                    ' into the error log.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("顧客種別ごとの説明文言取得エラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"顧客種別ごとの説明文言"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            ' The user sees a generic retrieval error; the specific ID and category appear only in
            ' the log.
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' On this path returnValue holds the non-empty wording text.
        Return True

    End Function

    ''' <summary>
    ''' 入力された顧客コードの会社情報、PCライセンスの顧客コードの会社情報が存在するか確認
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="targetKokyakuCd">[IN]入力された顧客コード</param>
    ''' <returns>True:存在チェック可能、False:存在チェック不可能</returns>
    Public Function IsExistKaishaInfo(ByVal targetPcLicenceId As String, ByVal targetKokyakuCd As String) As Boolean
        ' Returns True only when the statement reports a count of exactly 1 for the licence ID and
        ' the entered code. The count is a column value from the query's single row, not the row
        ' count.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020301", {"PcLicenceId", "InKokyakuCd"}, {targetPcLicenceId, targetKokyakuCd})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        ' The query must return one row carrying the count, regardless of what the
                        ' count is.
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("kokyaku_cd_count") Is Nothing OrElse _
                        ds.Tables(0).Rows(0).Item("kokyaku_cd_count").Equals(String.Empty) Then
                        ' This check guards against a missing count before the count is unboxed
                        ' below.
                        Throw New Exception("顧客コード検索数が NULL or 空")
                    ElseIf DirectCast(ds.Tables(0).Rows(0).Item("kokyaku_cd_count"), Long) <> 1 Then
                        LogError("入力された顧客コードが不正")
                        SuperForm.messageTitle("UTL_E20009", "初期登録", New String() {"顧客コード"}) 'UTL_E20009 入力された%sが不正です。
                        ' Index 2 is the tab whose customer code box gets focus next, so the user
                        ' lands on the field to correct.
                        tabInitialRegister.SelectedIndex = 2
                        txtEuKokyakuCd.Focus()
                        txtEuKokyakuCd.SelectAll()
                        ' This is a validation failure, not an exception: the user is shown the
                        ' message, the customer code tab is selected and the text is selected for
                        ' re-entry before returning False; the Finally blocks still run.
                        Return False
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using
        Catch ex As Exception
            ' Only exceptions reach here; the invalid-code case above already returned without
            ' this second message.
            LogError("入力された顧客コードの存在チェックエラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"入力された顧客コードの確認用情報"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' Reached only when the count was exactly 1.
        Return True

    End Function

    ''' <summary>
    ''' ログオン時の端末個別ライセンスＩＤに該当する会社レコードの取得処理（UTL2WC020301A）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="kaishaInfo">[OUT]取得した会社レコード</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetKaishaInfo(ByVal targetPcLicenceId As String, ByRef kaishaInfo As DataRow) As Boolean
        ' Clearing kaishaInfo before the query means that after False the caller holds Nothing
        ' rather than a row from an earlier call.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            '==========<会社レコードは取り直し>==========
            kaishaInfo = Nothing

            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<会社レコードを取得するＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020301A", {"PcLicenceId"}, {targetPcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        ' Only the table and row counts are checked. No column is validated, so
                        ' the caller gets the whole row as is, still attached to the query
                        ' result's table, and must handle null fields itself.
                        Throw New Exception("取得件数エラー")
                    End If

                    '==========<取得した会社レコードを返す>==========
                    kaishaInfo = ds.Tables(0).Rows(0)
                Catch ex As Exception
                    ' Rethrown so the outer Catch logs the error and shows the company-information
                    ' message.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("会社情報の取得エラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"会社情報"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            ' kaishaInfo stays Nothing on this path, so a caller can also test the row for
            ' Nothing.
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' On this path kaishaInfo is the single row returned by UTL2WC020301A.
        Return True

    End Function

    ''' <summary>
    ''' 初期登録画面表示に必要なクレジットカード会社の確認用情報の取得処理（UTL2WC020401）
    ''' </summary>
    ''' <param name="returnValue">[OUT]取得したクレジットカード会社のレコード一覧</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetCreditCardKaisha(ByRef returnValue As DataTable) As Boolean
        ' Takes no key and accepts any number of rows above zero, returning the whole table rather
        ' than a single value.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                ' The statement runs with no parameter lists, so the same card company list is
                ' read on every call.
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020401")
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    ' returnValue is assigned only after these checks pass, so after False the
                    ' caller's variable keeps whatever it held before.
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count = 0 Then
                        ' An empty list is an error, so True always brings at least one row. The
                        ' Copy below gives the caller a table of its own, separate from the
                        ' query's DataSet.
                        Throw New Exception("取得件数エラー")
                    End If
                    '==========<クレジットカード会社のレコード一覧を返す>==========
                    returnValue = ds.Tables(0).Copy
                Catch ex As Exception
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("クレジットカード会社一覧取得エラー" + "：予期しない例外エラーが発生しました。" _
              + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
              + "【エラーメッセージ】" + ex.Message _
              + "【StackTrace】" + ex.StackTrace)
            ' This method reports failure with a message that processing cannot continue, instead
            ' of the retrieval error message used by the other methods.
            SuperForm.messageTitle("UTL_E00005", "初期登録")  'UTL_E00005 エラーが発生し、処理を継続できません。
            ' The caller only needs to stop on False; the message has already been shown here.
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        Return True
    End Function

    ''' <summary>
    ''' システム管理者として紐づけている最新 PC ライセンスが存在するか確認する処理（UTL2WC020601）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]ログオン時の端末個別ライセンスＩＤ</param>
    ''' <param name="returnValue">[OUT]取得したシステム管理者の登録数</param>
    ''' <returns>True:処理成功、False:処理失敗</returns>
    Public Function GetSystemAdministratorCount(ByVal targetPcLicenceId As String, ByRef returnValue As Long) As Boolean
        ' Unlike the yes/no checks, this method returns the count itself and leaves judging it to
        ' the caller.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            ' Zero is left in place on failure, so a caller must check the return value before
            ' treating 0 as "no administrator".
            returnValue = 0
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020601", {"PcLicenceId"}, {targetPcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        ' One row with the count is required, even when the count is zero.
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("system_admin_count") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("system_admin_count").Equals(String.Empty) Then
                        ' Otherwise the count is unboxed with DirectCast, which needs a boxed
                        ' Long; any other type throws and is reported as a retrieval failure.
                        Throw New Exception("システム管理者登録数が NULL or 空")
                    Else
                        '==========<取得した端末個別ライセンスＩＤが旧 or 新の有効なシステム管理者数を返す>==========
                        returnValue = DirectCast(ds.Tables(0).Rows(0).Item("system_admin_count"), Long)
                    End If
                Catch ex As Exception
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("システム管理者の登録数取得エラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"システム管理者の登録状況"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            ' returnValue is still 0 here, which is why False must be checked first.
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' On this path returnValue holds the count read from the query.
        Return True
    End Function

    ''' <summary>
    ''' 入力されたユーザーＩＤを用いたログオンが可能であるか確認する（UTL2WC020603）
    ''' </summary>
    ''' <param name="userId">[IN]マスタに登録するユーザーＩＤ or 入力されたユーザーＩＤ(照合用)</param>
    ''' <param name="msgSuccessed">[IN]使用可能なユーザーＩＤのときの処理メッセージを表示するか否かのフラグ</param>
    ''' <param name="msgFailed">[IN]ユーザーＩＤの使用済みエラーのメッセージを表示するか否かのフラグ</param>
    ''' <returns>True:使用可能なユーザーＩＤ、False:使用不可能なユーザーＩＤ</returns>
    Public Function CanUseUserId(ByVal userId As String, Optional ByVal msgSuccessed As Boolean = False, Optional ByVal msgFailed As Boolean = False) As Boolean
        ' Returns True only when the query's user_id_count is 0. For example, a count of 0 gives
        ' True, plus UTL_I20001 if msgSuccessed is set. A count of 1 gives False, plus UTL_E20006
        ' and a jump to the user ID tab if msgFailed is set. Exceptions always show a message.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020603", {"UserId"}, {userId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count = 0 Then
                        ' Only an empty result is rejected here, unlike the exactly-one checks
                        ' elsewhere; if several rows come back, only the first row's count is
                        ' read.
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("user_id_count") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("user_id_count").Equals(String.Empty) Then
                        Throw New Exception("入力されたユーザーＩＤの使用数が NULL or 空")
                    ElseIf DirectCast(ds.Tables(0).Rows(0).Item("user_id_count"), Long) = 0 Then
                        ' With msgSuccessed left False, an accepted ID leaves only this info log
                        ' entry and no dialog.
                        LogInfo("入力されたユーザーＩＤは使用可能")
                        If msgSuccessed Then
                            SuperForm.messageTitle("UTL_I20001", "初期登録")
                        End If
                        ' Returning inside the inner Try still runs both Finally blocks, releasing
                        ' the accessor and writing the end log entry.
                        Return True
                    Else
                        LogError("入力されたユーザーＩＤは使用済み")

                        ' The log entry above is written whether or not msgFailed is set, but the
                        ' tab switch and focus change happen only when the message is shown.
                        If msgFailed Then
                            SuperForm.messageTitle("UTL_E20006", "初期登録")
                            ' Index 5 is the tab whose user ID box gets focus next, so the user
                            ' lands on the field to retype.
                            tabInitialRegister.SelectedIndex = 5
                            txtUserId.Focus()
                            txtUserId.SelectAll()
                        End If

                        ' A used ID and a retrieval error both give False, so a caller cannot tell
                        ' them apart from the return value alone.
                        Return False
                    End If
                Catch ex As Exception
                    ' Only real failures reach the outer Catch; a used ID has already returned
                    ' False above.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("入力されたユーザーＩＤの使用可否チェックエラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            ' This message is shown regardless of msgFailed, because the flag only controls the
            ' used-ID message.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"入力されたユーザーIDの確認用情報"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            Return False
        Finally
            ' Every path through the Try returns or throws into the Catch, which returns False, so
            ' no Return is needed after End Try.
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
    End Function

    ''' <summary>
    ''' 端末個別ライセンスＩＤの使用可能チェック処理（UTL2WC020003）
    ''' </summary>
    ''' <param name="targetPcLicenceId">[IN]入力された端末個別ライセンスＩＤ(照合用)</param>
    ''' <returns>True:使用可能なライセンスＩＤ、False:使用不可能なライセンスＩＤ</returns>
    Public Function CanUsePcLicenceId(ByVal targetPcLicenceId As String) As Boolean
        ' Accepts the entered licence ID only when the query reports a count of exactly 1. The
        ' rejection message and the switch to the first tab happen inside this method, so callers
        ' only act on the return value.
        Try
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：開始")
            '==========<アクセサを定義>==========
            Using accessor As New DataAccessor(ActiveKanriInfo)
                Dim result As IDataAccessResult
                Dim ds As DataSet
                Try
                    '==========<ＳＱＬを実行>==========
                    result = accessor.ExecuteQuery("UTL2WC020003", {"PcLicenceId"}, {targetPcLicenceId})
                    If result.ResultCode <> 0 Then
                        Throw New Exception(result.ErrorMessage)
                    End If
                    '==========<ＳＱＬの実行結果を判定>========== 
                    ds = result.DataSet
                    If ds Is Nothing OrElse ds.Tables.Count <> 1 Then
                        Throw New Exception("システムエラー")
                    ElseIf ds.Tables(0).Rows.Count <> 1 Then
                        ' One result row carrying the count is required; the count inside it is
                        ' judged below.
                        Throw New Exception("取得件数エラー")
                    ElseIf ds.Tables(0).Rows(0).Item("pc_kobetsu_licence_id_count") Is Nothing OrElse _
                           ds.Tables(0).Rows(0).Item("pc_kobetsu_licence_id_count").Equals(String.Empty) Then
                        Throw New Exception("有効な端末個別ライセンスＩＤ数が NULL or 空")
                    ElseIf DirectCast(ds.Tables(0).Rows(0).Item("pc_kobetsu_licence_id_count"), Long) <> 1 Then
                        ' For example, a count of 0 or 2 logs this error, shows UTL_E20004 and
                        ' returns False, while 1 skips this branch and the method returns True.
                        LogError("端末個別ライセンスＩＤ使用不可：端末管理テーブルに未登録 or 無効な端末管理ステータス")

                        SuperForm.messageTitle("UTL_E20004", "初期登録")  'UTL_E20004 端末個別ライセンスＩＤを使用できません。
                        tabInitialRegister.SelectedIndex = 0 'PCライセンスチェック用タブを選択
                        txtPcLicenceId.Focus()
                        txtPcLicenceId.SelectAll()

                        ' The input is rejected without an exception, so the generic retrieval
                        ' error below is not shown as well.
                        Return False
                    End If
                Catch ex As Exception
                    ' Reached only by exceptions; the rejected-ID case has already returned
                    ' without passing through here.
                    Throw ex
                Finally
                    If accessor IsNot Nothing Then
                        accessor.Dispose()
                    End If
                End Try
            End Using

        Catch ex As Exception
            LogError("端末個別ライセンスＩＤの使用可否チェックエラー" + "：予期しない例外エラーが発生しました。" _
                + "【メソッド】" + MethodInfo.GetCurrentMethod.Name _
                + "【エラーメッセージ】" + ex.Message _
                + "【StackTrace】" + ex.StackTrace)
            ' Used only for exceptions, so the user sees a different message from the rejected-ID
            ' case above.
            SuperForm.messageTitle("UTL_E20021", "初期登録", New String() {"入力された端末個別ライセンスＩＤの確認用情報"}) 'UTL_E20021 %sの取得処理でエラーが発生しました。
            Return False
        Finally
            LogDebug(MethodInfo.GetCurrentMethod.Name + "：終了")
        End Try
        ' Reached only when the count was exactly 1 and no exception occurred.
        Return True

    End Function

End Class
