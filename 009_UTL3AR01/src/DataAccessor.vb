Imports System.IO
Imports UTL3AR01.DataAccessResultException
Imports UTL2LO03.Logger

''' --------------------------------------------------
''' <summary>
''' アクセサ
''' </summary>
''' <remarks>
''' </remarks>
''' --------------------------------------------------
Public Class DataAccessor : Implements IDisposable
  ''' <summary>
  ''' The PROC_ codes are passed unchanged as the processing type to both web service variants.
  ''' GetProcTypeString turns the same values back into labels for the entry and exit log lines, so
  ''' a new code needs a case there too, or it is logged with an empty label.
  ''' </summary>
  Private Const PROC_OPEN As Integer = 0
  Private Const PROC_CLOSE As Integer = 1
  Private Const PROC_COMMIT As Integer = 2
  Private Const PROC_ROLLBACK As Integer = 3
  Private Const PROC_QUERY As Integer = 4
  Private Const PROC_NONQUERY As Integer = 5

  ''' <summary>バイナリタイプ：Xml</summary>
  Private Const BINARY_XML As Integer = 1
  ''' <summary>バイナリタイプ：Binary</summary>
  Private Const BINARY_BINARY As Integer = 2

  ''' <summary>HTTPステータス 400 発生時のメッセージ文</summary>
  Private Const HTTP_ERR_400 As String = "HTTP ステータス 400: Bad Request で要求が失敗しました。"

  '---------------------------------------------
  ' アクセスモード列挙体
  '---------------------------------------------
  Public Enum AccessMode
    ''' <summary>ノーマルモード（SOAP形式）</summary>
    Normal = 0
    ''' <summary>バイナリモード（バイナリシリアライズ）</summary>
    BinaryXML = 1
    ''' <summary>バイナリモード（バイナリシリアライズ）</summary>
    BinaryBinary = 2
  End Enum
  '=================================================
  ' アクセスモード取得（管理情報の項目[com_accessMode]よりアクセスモードを取得する）
  '=================================================
  Public Shared Function GetAccessMode(ByVal _active_kanriInfo As Hashtable) As AccessMode
    ' Normal is the fallback. A missing key, or any string other than the two exact,
    ' case-sensitive spellings tested below, yields Normal. That includes the empty string that
    ' SetAccessMode stores for Normal.
    Dim mode As AccessMode = AccessMode.Normal

    If _active_kanriInfo("com_accessMode") Is Nothing Then
      Return mode
    End If

    ' These are the same spellings SetAccessMode writes, so the two methods round-trip. For
    ' example, "BinaryXml" maps to BinaryXML, while "binaryxml" falls back to Normal.
    If CStr(_active_kanriInfo("com_accessMode")) = "BinaryXml" Then
      mode = DataAccessor.AccessMode.BinaryXML
    ElseIf CStr(_active_kanriInfo("com_accessMode")) = "BinaryBinary" Then
      mode = DataAccessor.AccessMode.BinaryBinary
    End If

    Return mode
  End Function

  '=================================================
  ' アクセスモード設定（管理情報の項目[com_accessMode]にアクセスモードを設定し、設定前のアクセスモードを返す）
  '=================================================
  Public Shared Function SetAccessMode(ByRef _active_kanriInfo As Hashtable, mode As AccessMode) As AccessMode

    ' The previous mode is read before the table is changed, so the caller can restore it later by
    ' passing the returned value back in. The Hashtable is modified in place, so the caller's own
    ' table changes.
    Dim oldMode As AccessMode = GetAccessMode(_active_kanriInfo)

    ' アクセスモード設定
    Select Case mode
      Case AccessMode.BinaryXML
        _active_kanriInfo("com_accessMode") = "BinaryXml"
      Case AccessMode.BinaryBinary
        ' バイナリ拡張
        _active_kanriInfo("com_accessMode") = "BinaryBinary"
      Case Else
        ' Normal, and any enum value not listed, is stored as an empty string rather than removing
        ' the key. GetAccessMode reads that back as Normal through its fallback.
        _active_kanriInfo("com_accessMode") = String.Empty
    End Select

    ' ログ設定
    Logger.AppLog.LogPFP("UTL2WC01.DataAccessor", System.Reflection.MethodBase.GetCurrentMethod.Name, "AccessMode=" & [Enum].GetName(GetType(AccessMode), mode))

    ' Example: the table holds "BinaryXml" and the call passes Normal. The key becomes an empty
    ' string and BinaryXML is returned.
    Return oldMode
  End Function


  ''' <summary>
  ''' バイナリタイプを返す</summary>
  Private Function GetBinaryType() As Integer

    ' 動作バイナリモードに応じてタイプ設定
    If GetAccessMode(Me.active_kanriInfo) = AccessMode.BinaryBinary Then
      ' BINARY_BINARY makes BinarySerialize use binary remoting format. Every other mode falls to
      ' BINARY_XML. DoAccess only calls this on its non-Normal path, where the mode is BinaryXML
      ' or BinaryBinary.
      Return BINARY_BINARY
    Else
      Return BINARY_XML
    End If

  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 直前の実行結果を取得
  ''' </summary>
  ''' ------------------------------------------
  Public ReadOnly Property LastResult As IDataAccessResult
    Get
      ' Holds whatever the most recent DoAccess produced, including error results built locally.
      ' Close resets it to Nothing.
      Return _LastResult
    End Get
  End Property


  ''' ------------------------------------------
  ''' <summary>
  ''' 接続ID
  ''' </summary>
  ''' ------------------------------------------
  Public ReadOnly Property SessionID As String
    Get
      ' The session ID is not stored on its own. It is read from the first Status row of the last
      ' result, so any call that replaces _LastResult also changes the ID that later calls send to
      ' the service.
      If _LastResult Is Nothing Then
        Return Nothing
      Else
        Return _LastResult.SessionID
      End If
    End Get
  End Property


  ''' ------------------------------------------
  ''' <summary>
  ''' 接続済みか
  ''' </summary>
  ''' ------------------------------------------
  Public ReadOnly Property IsOpened() As Boolean
    Get
      ' Connection state is derived, not stored: opened means the last result carried a non-null
      ' session ID. An error result built with a null SessionID therefore makes the accessor look
      ' closed. Close clears the result, so IsOpened becomes False afterward.
      Return SessionID IsNot Nothing
    End Get
  End Property

  ''' ------------------------------------------
  ''' <summary>
  ''' 最後に実行した結果
  ''' </summary>
  ''' ------------------------------------------
  Private _LastResult As DataAccessResult

  ''' ------------------------------------------
  ''' <summary>
  ''' コンストラクタ（アクセスモード： デフォルト）
  ''' </summary>
  ''' ------------------------------------------
  Public Sub New(ByVal _active_kanriInfo As Hashtable)
    ' コンストラクタ
    If _active_kanriInfo Is Nothing Then
      ' 管理情報が存在しない場合はダミー生成
      active_kanriInfo = New Hashtable
      ' Without a management table, a placeholder table is built so later lookups of these keys
      ' find entries. Those lookups are for logging and for the user ID sent to the binary
      ' service. com_accessMode is not set, so the mode resolves to Normal.
      active_kanriInfo("com_licenceId") = String.Empty
      active_kanriInfo("user_kanriUserId") = "DataAccessor.Disopose"
      active_kanriInfo("user_kokyakuCd") = String.Empty
      active_kanriInfo("kaisha_kokyakuCd") = String.Empty
      active_kanriInfo("kaisha_siteaddress") = String.Empty
      ' The app ID here is the namespace of this object's runtime type.
      active_kanriInfo("active_appId") = Me.GetType.Namespace.ToString
    Else
      ' 管理情報が存在する場合は情報を複製
      active_kanriInfo = New Hashtable
      ' Only these seven keys are copied into a fresh table. Later changes to the caller's table,
      ' including SetAccessMode, do not reach this instance, so its access mode is fixed at
      ' construction.
      active_kanriInfo("com_licenceId") = _active_kanriInfo("com_licenceId")
      active_kanriInfo("user_kanriUserId") = _active_kanriInfo("user_kanriUserId")
      active_kanriInfo("user_kokyakuCd") = _active_kanriInfo("user_kokyakuCd")
      active_kanriInfo("kaisha_kokyakuCd") = _active_kanriInfo("kaisha_kokyakuCd")
      active_kanriInfo("kaisha_siteaddress") = _active_kanriInfo("kaisha_siteaddress")
      active_kanriInfo("active_appId") = _active_kanriInfo("active_appId")
      active_kanriInfo("com_accessMode") = _active_kanriInfo("com_accessMode")
    End If


    ' サービスオブジェクト取得
    If AccessMode.Normal = GetAccessMode(active_kanriInfo) Then
      ' 標準モード
      Logger.AppLog.LogPFP(Me.GetType.FullName, "New", "->UTL2BW01.SuperWebServiceConnector.getWebService('DataAccessService')")
      ' Exactly one of Service or ServiceB is assigned, chosen by the same mode test that DoAccess
      ' repeats on every call. Because active_kanriInfo is a private copy, the two tests always
      ' agree.
      Me.Service = SuperWebServiceConnector.getWebService("DataAccessService", active_kanriInfo)
    Else
      ' バイナリシリアライズモード
      Logger.AppLog.LogPFP(Me.GetType.FullName, "New", "->UTL2BW01.SuperWebServiceConnector.getWebService('DataAccessServiceB')")
      Me.ServiceB = SuperWebServiceConnector.getWebService("DataAccessServiceB", active_kanriInfo)
    End If
  End Sub
  ''' <summary>
  ''' Service and ServiceB are the two web service proxies. Only the one matching the access mode is
  ''' non-null, and Dispose disposes whichever exists.
  ''' </summary>
  Private Service As DataAccessService.DataAccessService = Nothing
  Private ServiceB As DataAccessServiceB.DataAccessServiceB = Nothing
  ''' <summary>
  ''' Private copy of the management table built in the constructor. It supplies the access mode,
  ''' the user ID used in logs and sent to ServiceB, and the app ID used in the SQLID log.
  ''' </summary>
  Private active_kanriInfo As Hashtable

  ''' --------------------------------------------------
  ''' <summary>
  ''' Webサービスアクセス処理
  ''' </summary>
  ''' <remarks>
  ''' 内部用アクセス処理
  ''' </remarks>
  ''' <param name="ProcType">処理種別</param>
  ''' <param name="Batch">実行SQL情報一式</param>
  ''' <returns>実行結果</returns>
  ''' --------------------------------------------------
  Private Function DoAccess(ByVal ProcType As Integer, ByVal Batch As BatchSqlInfo) As DataAccessResult
    ' An empty batch never reaches the service. It returns a locally built success result carrying
    ' the current session ID, and _LastResult is left unchanged.
    If Batch.Count = 0 Then
      ' バッチ件数が0件の場合は、正常応答が返ってきたように振舞う。
      Return createDefaultSuccessResult(SessionID)
    Else
      ' Flattens the batch into arrays indexed 0 to Count-1: SQL IDs, positional argument arrays,
      ' and one named-parameter table per entry. Each table is renamed to its index ("0", "1",
      ' ...) so tables line up with SQL IDs by position.
      Dim BatchLast As Integer = Batch.Count - 1
      Dim SqlIDs(BatchLast) As String
      Dim SqlArgss(BatchLast)() As Object
      Dim NamedParamss As New DataSet()

      ' If an entry fails partway through the loop, the exception is only logged and the partly
      ' filled arrays are still sent on. Entries from the failing index onward stay Nothing in
      ' SqlIDs and SqlArgss.
      Try
        For i As Integer = 0 To BatchLast
          SqlIDs(i) = Batch(i).SqlID
          SqlArgss(i) = Batch(i).SqlArgs
          NamedParamss.Tables.Add(Batch.NamedParams(i))
          NamedParamss.Tables(i).TableName = CStr(i)
        Next
      Catch ex As Exception
        Logger.AppLog.Error(Me.GetType.FullName, active_kanriInfo("user_kanriUserId"), ex.Message)
      End Try

      ' Hands the flattened batch to the array overload, which makes the actual service call.
      Return DoAccess(ProcType, SqlIDs, SqlArgss, NamedParamss)
    End If
  End Function

  ''' --------------------------------------------------
  ''' <summary>
  ''' Webサービスアクセス処理
  ''' </summary>
  ''' <remarks>
  ''' 内部用アクセス処理
  ''' </remarks>
  ''' <param name="ProcType">処理種別</param>
  ''' <param name="SqlID">実行SQLID</param>
  ''' <param name="SqlArgs">実行SQL引数群</param>
  ''' <param name="NamedParams">引数名引数データ</param>
  ''' <returns>実行結果</returns>
  ''' --------------------------------------------------
  Private Function DoAccess(ByVal ProcType As Integer, ByVal SqlID As String, ByVal SqlArgs() As Object, ByVal NamedParams As DataTable) As DataAccessResult
    ' Wraps a single SQL into one-element arrays so every entry point shares the array overload.
    ' The given table is added to a new DataSet, so it must not already belong to another DataSet.
    ' The DataTable overloads of ExecuteQuery and ExecuteNonQuery pass Params.Copy() for that
    ' reason.
    Dim ParamsSet As New DataSet()
    ParamsSet.Tables.Add(NamedParams)
    Return DoAccess(ProcType, New String() {SqlID}, New Object()() {SqlArgs}, ParamsSet)
  End Function

  ''' --------------------------------------------------
  ''' <summary>
  ''' Webサービスアクセス処理
  ''' </summary>
  ''' <remarks>
  ''' 内部用アクセス処理
  ''' </remarks>
  ''' <param name="ProcType">処理種別</param>
  ''' <param name="SqlID">実行SQLID</param>
  ''' <param name="SqlArgss">実行SQL引数群</param>
  ''' <param name="NamedParamss">引数名引数データセット</param>
  ''' <returns>実行結果</returns>
  ''' --------------------------------------------------
  Private Function DoAccess(ByVal ProcType As Integer, ByVal SqlID() As String, ByVal SqlArgss()() As Object, ByVal NamedParamss As DataSet) As DataAccessResult
    ' callerSub and callerSub2 are handed to the logger's paired calls: LogPFS with LogPFE, and
    ' LogPFG with LogPFF. What they hold is decided by the logger.
    Dim callerSub As Object = Nothing
    Dim callerSub2 As Object = Nothing
    ' bindType is set and used only on the binary path.
    Dim bindType As Integer

    Logger.AppLog.LogPFS(callerSub, Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "ProcType=" & GetProcTypeString(ProcType))

    ' NULLの場合に備えてフィールドを準備する
    If Not NamedParamss Is Nothing Then
      ' Every parameter table without columns gets a placeholder "dummy" column. Open, Commit,
      ' Rollback and Close pass Nothing and skip this step. The parameterless ExecuteQuery and
      ' ExecuteNonQuery overloads pass an empty DataTable, which gets the column here.
      For Each dtb As DataTable In NamedParamss.Tables
        If dtb.Columns.Count = 0 Then dtb.Columns.Add("dummy")
      Next
    End If

    Try

      ' ログにSQLIDを出力する処理を追記
      If Not SqlID Is Nothing Then
        ' Each SQL ID is logged twice: once as an Info line with the app ID and user ID, and once
        ' as a trace line.
        For Each sid As String In SqlID
          Logger.AppLog.Info(active_kanriInfo("active_appId"), Me.active_kanriInfo("user_kanriUserId"), "SQLID : " + sid)
          Logger.AppLog.LogPFP(Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "SQLID=" & sid)
        Next
      End If

      ' アクセスモードに応じて処理（標準モード）
      If AccessMode.Normal = GetAccessMode(active_kanriInfo) Then
        ' Normal mode sends the DataSet directly with the current SessionID, so the session
        ' returned by Open travels with every later call. The reply must contain a "Status" table,
        ' otherwise the DataAccessResult constructor throws into the catch below.
        Logger.AppLog.LogPFG(callerSub2, Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "->Service.DoAccess()")
        _LastResult = New DataAccessResult(Service.DoAccess(ProcType, SessionID, SqlID, SqlArgss, NamedParamss))
        Logger.AppLog.LogPFF(callerSub2, Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "->Service.DoAccess()")
      Else
        ' アクセスモードに応じて処理（バイナリモード）
        bindType = GetBinaryType()
        ' The log line records which binary type is used for both directions of this call.
        Logger.AppLog.LogPFG(callerSub2, Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "->ServiceB.DoAccess() binaryType=" & bindType)
        Dim ba As Byte()

        ' The binary service also receives the user ID as a string; a missing key makes ToString
        ' throw, which the catch below handles. Parameters are serialized and compressed first. If
        ' that fails, BinarySerialize logs it and returns Nothing, and Nothing is sent.
        ba = ServiceB.DoAccess(ProcType, bindType, Me.active_kanriInfo("user_kanriUserId").ToString, _
                               SessionID, SqlID, SqlArgss, Me.BinarySerialize(bindType, NamedParamss))

        ' The reply is decompressed and deserialized. If that yields Nothing, the DataAccessResult
        ' constructor fails on it and the catch block builds an error result instead.
        _LastResult = New DataAccessResult(Me.BinaryDeserialize(bindType, ba))
        Logger.AppLog.LogPFF(callerSub2, Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "->ServiceB.DoAccess()")
      End If

      ' A nonzero ResultCode is passed through DataAccessResultException, and _LastResult becomes
      ' that object's Result. The exception object is not thrown here, so callers see the failure
      ' only in the returned result.
      If _LastResult.ResultCode <> 0 Then
        Dim ex As DataAccessResultException = New DataAccessResultException(_LastResult)
        _LastResult = ex.Result
      End If

    Catch ex As Exception

      '例外発生による正常でない応答をでっち上げる

      If _LastResult Is Nothing Then
        ' When no result exists yet, a Status table is built by hand with the same six columns as
        ' createDefaultSuccessResult, so every DataAccessResult accessor can read row 0.
        Dim ds As New DataSet("Result")
        Dim dt As New DataTable("Status")

        dt.Columns.Add("SessionID", GetType(String))
        dt.Columns.Add("ResultCode", GetType(Integer))
        dt.Columns.Add("ErrorType", GetType(String))
        dt.Columns.Add("ErrorMessage", GetType(String))
        dt.Columns.Add("SQLErrorCode", GetType(String))
        dt.Columns.Add("SQLErrorMessage", GetType(String))
        ' The row holds a null SessionID, ResultCode 1, and the exception's type name and message;
        ' the two SQL error columns stay DBNull. With a null SessionID, IsOpened turns False after
        ' this error.
        dt.Rows.Add(Nothing, 1, ex.GetType.FullName, ex.Message)
        ds.Tables.Add(dt)
        ' The constructor removes the Status table from this DataSet named "Result", so the error
        ' result carries no data tables.
        _LastResult = New DataAccessResult(ds)
      Else
        ' 成功ならエラーモードのResultCodeにする
        If _LastResult.StatusTable.Rows(0)("ResultCode").ToString = "0" Then
          ' This branch also runs when the exception came before this call's reply, in which case
          ' _LastResult still holds an earlier call's result. A success status is rewritten into
          ' an error row that keeps the session ID, so IsOpened stays True. A status that already
          ' failed is left as it was.
          Dim sid As String = _LastResult.SessionID
          _LastResult.StatusTable.Rows.RemoveAt(0)
          _LastResult.StatusTable.Rows.Add(sid, 1, ex.GetType.FullName, ex.Message)
          ' After the remove and re-add, row 0 is the new error row; AcceptChanges marks it
          ' unchanged.
          _LastResult.StatusTable.AcceptChanges()
        End If
      End If

      ' The built or rewritten error result goes through DataAccessResultException, as a nonzero
      ' code does. The exception message is then logged under the namespace and user ID.
      Dim newEx As DataAccessResultException = New DataAccessResultException(_LastResult)
      _LastResult = newEx.Result
      Logger.AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)

      ' エラーメッセージに "HTTP ステータス 400" が含まれる場合、通信状況等が悪い状態にあり、
      ' この場合リクエスト再送が機能しない可能性が高いため、メッセージを表示する
      If ex.Message.IndexOf(HTTP_ERR_400) >= 0 Then
        ' Only a message containing the exact HTTP_ERR_400 text shows a modal OK-only box, which
        ' blocks the calling thread until the user dismisses it. Other errors produce no UI here.
        MsgBox("通信エラーが発生しました。" & vbCrLf & "再度、操作を行ってください。", MsgBoxStyle.OkOnly, "エラー")
      End If

    Finally
      ' Runs on both the success and error paths, so each start entry from LogPFS gets a matching
      ' end entry.
      Logger.AppLog.LogPFE(callerSub, Me.GetType.FullName, Reflection.MethodBase.GetCurrentMethod.Name, "ProcType=" & GetProcTypeString(ProcType))
    End Try

    ' Errors caught above are returned as a result rather than thrown. The returned object is the
    ' one stored in _LastResult, so SessionID and IsOpened reflect it.
    Return _LastResult
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' リソースの解放
  ''' </summary>
  ''' ------------------------------------------
  Public Sub Dispose() Implements IDisposable.Dispose
    ' Close runs first so an open session gets a PROC_CLOSE request before the proxies are
    ' released. A failure there is only logged, and the proxies are still disposed in the Finally.
    Try
      Close()
    Catch ex As Exception
      Logger.AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)
    Finally
      If Not Service Is Nothing Then
        Service.Dispose()
      End If
      If Not ServiceB Is Nothing Then
        ServiceB.Dispose()
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Maps each PROC_ code to its name for logging; unknown codes yield an empty string.
  ''' </summary>
  Private Function GetProcTypeString(ByVal ProcType As Integer) As String
    Select Case ProcType
      Case PROC_QUERY : Return "PROC_QUERY"
      Case PROC_NONQUERY : Return "PROC_NONQUERY"
      Case PROC_OPEN : Return "PROC_OPEN"
      Case PROC_CLOSE : Return "PROC_CLOSE"
      Case PROC_COMMIT : Return "PROC_COMMIT"
      Case PROC_ROLLBACK : Return "PROC_ROLLBACK"

      Case Else : Return String.Empty
    End Select
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 接続開始
  ''' </summary>
  ''' ------------------------------------------
  Public Function Open() As IDataAccessResult
    ' Any current session is closed first, which also clears _LastResult, so the open request
    ' below is sent with a null SessionID.
    Close()
    ' The Nothing arguments are cast to array types so the call resolves to the array overload; an
    ' untyped Nothing would match both four-argument overloads. The new session ID arrives in the
    ' reply's Status row and becomes SessionID.
    Return DoAccess(PROC_OPEN, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' コミット
  ''' </summary>
  ''' ------------------------------------------
  Public Function Commit() As IDataAccessResult
    ' Sends the current SessionID with no SQL. Failure shows up in the result's ResultCode, not as
    ' an exception.
    Return DoAccess(PROC_COMMIT, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' ロールバック
  ''' 個々で例外処理を行うよう修正
  ''' </summary>
  ''' ------------------------------------------
  Public Function Rollback() As IDataAccessResult
    ' DoAccess catches its own errors, so this handler covers only exceptions that escape it. In
    ' that case the exception is logged and the caller gets a success result with the current
    ' SessionID.
    Try
      Return DoAccess(PROC_ROLLBACK, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
    Catch ex As Exception
      Logger.AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)
    End Try
    Return createDefaultSuccessResult(SessionID)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 接続終了
  ''' </summary>
  ''' 個々で例外処理を行うよう修正
  ''' ------------------------------------------
  Public Function Close() As IDataAccessResult
    ' A close request is sent only when a session ID exists; otherwise nothing goes to the
    ' service.
    If IsOpened Then
      ' 例外発生時でも必ずnewするように_LastResultにNothingを入れないとErrorが発生している
      Try
        ' The Finally clears _LastResult after the return value has been taken. IsOpened is
        ' therefore False afterward even if the close failed, while the caller still receives the
        ' close reply.
        Return DoAccess(PROC_CLOSE, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
      Catch ex As Exception
        Logger.AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)
      Finally
        _LastResult = Nothing
      End Try
    End If
    ' Reached when no session was open or when the close attempt threw. It returns a success
    ' result with a null session ID.
    Return createDefaultSuccessResult(Nothing)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">クエリーSQLID</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlID As String) As IDataQueryResult
    ' Each SqlID overload wraps the ID in an SQLInfo with an empty positional argument array and
    ' forwards to the matching SQLInfo overload.
    Return ExecuteQuery(New SQLInfo(SqlID, New Object() {}))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">クエリーSQLID</param>
  ''' <param name="Params">引数データテーブル</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlID As String, ByVal Params As DataTable) As IDataQueryResult
    ' The table is copied in the SQLInfo overload, so the caller's table never joins the request
    ' DataSet.
    Return ExecuteQuery(New SQLInfo(SqlID, New Object() {}), Params)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">クエリーSQLID</param>
  ''' <param name="Params">引数データロー</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlID As String, ByVal Params As DataRow) As IDataQueryResult
    ' The row is turned into a parameter table in the SQLInfo overload.
    Return ExecuteQuery(New SQLInfo(SqlID, New Object() {}), Params)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">クエリーSQLID</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlID As String, ByVal ParamNames() As String, ByVal ParamValues() As Object) As IDataQueryResult
    Return ExecuteQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">クエリーSQLID</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' <param name="ParamTypes">引数型群</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlID As String, ByVal ParamNames() As String, ByVal ParamValues() As Object, ByVal ParamTypes() As Type) As IDataQueryResult
    Return ExecuteQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues, ParamTypes)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">クエリー実行SQL情報</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlInfo As SQLInfo) As IDataQueryResult
    ' No named parameters: an empty DataTable is sent, and DoAccess gives it a "dummy" column.
    Return DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, New DataTable())
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">クエリー実行SQL情報</param>
  ''' <param name="Params">引数データテーブル</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataTable) As IDataQueryResult
    ' Params.Copy() is sent so the caller's table is not attached to the request DataSet. Adding
    ' the original would fail if it already belonged to a DataSet, and would leave it bound to
    ' this one.
    Return DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, Params.Copy())
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">クエリー実行SQL情報</param>
  ''' <param name="Params">引数データロー</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataRow) As IDataQueryResult
    ' NamedParamsUtils.createDataTable builds the parameter table from the row, and the table it
    ' returns is added to the request DataSet as is.
    Return DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(Params))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">クエリー実行SQL情報</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlInfo As SQLInfo, ByVal ParamNames() As String, ByVal ParamValues() As Object) As IDataQueryResult
    ' Names and values are paired into a parameter table by NamedParamsUtils.createDataTable.
    Return DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">クエリー実行SQL情報</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' <param name="ParamTypes">引数型群</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal SqlInfo As SQLInfo, ByVal ParamNames() As String, ByVal ParamValues() As Object, ByVal ParamTypes() As Type) As IDataQueryResult
    ' Same as the two-array form, with the column types given explicitly.
    Return DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues, ParamTypes))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' クエリーSQLの実行
  ''' </summary>
  ''' <param name="Batch">クエリーバッチ実行SQL情報群</param>
  ''' ------------------------------------------
  Public Function ExecuteQuery(ByVal Batch As BatchSqlInfo) As IDataQueryResult
    ' All batch entries go in one request, each with its own SQL ID, argument array and named
    ' table. An empty batch returns a success result without calling the service.
    Return DoAccess(PROC_QUERY, Batch)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">非クエリーSQLID</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlID As String) As IDataNonQueryResult
    ' The ExecuteNonQuery overloads mirror ExecuteQuery one for one; only the code sent is
    ' PROC_NONQUERY, and results are read through AffectedRowCount.
    Return ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">非クエリーSQLID</param>
  ''' <param name="Params">引数データテーブル</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlID As String, ByVal Params As DataTable) As IDataNonQueryResult
    Return ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), Params)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">非クエリーSQLID</param>
  ''' <param name="Params">引数データロー</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlID As String, ByVal Params As DataRow) As IDataNonQueryResult
    Return ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), Params)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">非クエリーSQLID</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlID As String, ByVal ParamNames() As String, ByVal ParamValues() As Object) As IDataNonQueryResult
    Return ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlID">非クエリーSQLID</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' <param name="ParamTypes">引数型群</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlID As String, ByVal ParamNames() As String, ByVal ParamValues() As Object, ByVal ParamTypes() As Type) As IDataNonQueryResult
    Return ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues, ParamTypes)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">非クエリー実行SQL情報</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo) As IDataNonQueryResult
    Return DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, New DataTable())
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">非クエリー実行SQL情報</param>
  ''' <param name="Params">引数データテーブル</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataTable) As IDataNonQueryResult
     ' Copy() is needed here for the same DataSet ownership reason as in ExecuteQuery.
     Return DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, Params.Copy())
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">非クエリー実行SQL情報</param>
  ''' <param name="Params">引数データロー</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataRow) As IDataNonQueryResult
    Return DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(Params))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">非クエリー実行SQL情報</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, ByVal ParamNames() As String, ByVal ParamValues() As Object) As IDataNonQueryResult
    Return DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues))
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="SqlInfo">非クエリー実行SQL情報</param>
  ''' <param name="ParamNames">引数名群</param>
  ''' <param name="ParamValues">引数値群</param>
  ''' <param name="ParamTypes">引数型群</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, ByVal ParamNames() As String, ByVal ParamValues() As Object, ByVal ParamTypes() As Type) As IDataNonQueryResult
     Return DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues, ParamTypes))
  End Function


  ''' ------------------------------------------
  ''' <summary>
  ''' 非クエリーSQLの実行
  ''' </summary>
  ''' <param name="Batch">非クエリーバッチ実行SQL情報群</param>
  ''' ------------------------------------------
  Public Function ExecuteNonQuery(ByVal Batch As BatchSqlInfo) As IDataNonQueryResult
    ' Per-entry counts of a batch are read with AffectedRowCount(Index).
    Return DoAccess(PROC_NONQUERY, Batch)
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 安全マシン文字列変換
  ''' </summary>
  ''' <param name="obj">解析オブジェクト</param>
  ''' <returns>変換文字列</returns>
  ''' ------------------------------------------
  Private Shared Function DBNullSafeToString(ByVal obj As Object) As String
    ' Nothing and DBNull both map to Nothing, so the status accessors never hand DBNull to
    ' callers.
    If obj Is Nothing OrElse obj Is DBNull.Value Then
      Return Nothing
    Else
      Return obj.ToString()
    End If
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' 安全マシン整数変換
  ''' </summary>
  ''' <param name="obj">解析オブジェクト</param>
  ''' <returns>返還整数値</returns>
  ''' ------------------------------------------
  Private Shared Function DBNullSafeToInteger(ByVal obj As Object) As Integer
    ' Nothing and DBNull map to 0, so a missing ResultCode reads as success. Other values go
    ' through CInt, which throws for non-numeric text and rounds halves to even, for example 2.5
    ' becomes 2.
    If obj Is Nothing OrElse obj Is DBNull.Value Then
      Return 0
    Else
      Return CInt(obj)
    End If
  End Function

  ''' ------------------------------------------
  ''' <summary>
  ''' デフォルト応答結果作成
  ''' </summary>
  ''' <param name="SessionID">接続ID</param>
  ''' <returns>デフォルト応答結果</returns>
  ''' ------------------------------------------
  Private Shared Function createDefaultSuccessResult(ByVal SessionID As String) As DataAccessResult
    ' Builds the same six-column Status table the error path uses, with one row holding only
    ' SessionID and ResultCode 0.
    Dim tbl As New DataTable("Status")
    tbl.Columns.Add("SessionID", GetType(String))
    tbl.Columns.Add("ResultCode", GetType(Integer))
    tbl.Columns.Add("ErrorType", GetType(String))
    tbl.Columns.Add("ErrorMessage", GetType(String))
    tbl.Columns.Add("SQLErrorCode", GetType(String))
    tbl.Columns.Add("SQLErrorMessage", GetType(String))
    ' With two values, only the first two columns are filled; the rest stay DBNull and read as
    ' Nothing through the accessors.
    tbl.Rows.Add(SessionID, 0)
    Dim ds As New DataSet()
    ds.Tables.Add(tbl)
    ' The DataSet holds only the Status table, which the constructor removes. So FirstRow returns
    ' Nothing, UniqueResult returns DBNull and AffectedRowCount returns 0 on this result.
    Return New DataAccessResult(ds)
  End Function


  ''' ------------------------------------------------------------
  ''' <summary>
  ''' バイナリシリアライズ転送用に、DataSetをシリアライズし、圧縮する</summary>
  ''' <param name="binaryType">種別</param>
  ''' <param name="ds">変換対象のDataSet</param>
  ''' <returns>圧縮したbyte()</returns>
  ''' ------------------------------------------------------------
  Private Function BinarySerialize(ByVal binaryType As Integer, ByVal ds As DataSet) As Byte()

    ' A null DataSet or any failure yields Nothing. Failures are logged with the method name and
    ' not rethrown.
    Dim ba As Byte() = Nothing
    Try
      If Not ds Is Nothing Then
        ' BinaryBinary selects binary remoting format and any other type selects XML. Either way
        ' the DataSet is wrapped by BinaryFormatter and then Deflate-compressed.
        If BINARY_BINARY = binaryType Then
          ' BinaryBinaryの場合
          ds.RemotingFormat = System.Data.SerializationFormat.Binary
        Else
          ' BinaryXML,Binaryの場合
          ds.RemotingFormat = System.Data.SerializationFormat.Xml
        End If

        Using ms = New System.IO.MemoryStream()
          Dim formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
          formatter.Serialize(ms, ds)
          ' The serialized bytes are compressed before leaving the using block; BinaryDeserialize
          ' undoes both steps on the reply.
          ba = Compress(ms.ToArray)
        End Using
      End If
    Catch ex As Exception
      Logger.AppLog.Error(Me.GetType.FullName, Me.active_kanriInfo("user_kanriUserId"), Reflection.MethodBase.GetCurrentMethod.Name & ":" & ex.Message)
    End Try

    Return ba

  End Function

  ''' ------------------------------------------------------------
  ''' <summary>
  ''' バイナリシリアライズ転送用に、圧縮されたbyte()をDataSetに展開する</summary>
  ''' <param name="binaryType">種別</param>
  ''' <param name="data">展開するbyte()</param>
  ''' <returns>DataSet</returns>
  ''' ------------------------------------------------------------
  Private Function BinaryDeserialize(ByVal binaryType As Integer, ByVal data As Byte()) As DataSet

    ' Reverses BinarySerialize by decompressing and then running BinaryFormatter. The binaryType
    ' argument is not read in this method.
    Dim ds As DataSet = Nothing
    Try
      If Not data Is Nothing Then
        data = Decompress(data)

        Using ms = New System.IO.MemoryStream(data)
          Dim formatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
          ' A null input or any failure returns Nothing. DoAccess then fails in the
          ' DataAccessResult constructor and builds an error result.
          ds = CType(formatter.Deserialize(ms), DataSet)
        End Using
      End If

    Catch ex As Exception
      Logger.AppLog.Error(Me.GetType.FullName, Me.active_kanriInfo("user_kanriUserId"), Reflection.MethodBase.GetCurrentMethod.Name & ":" & ex.Message)
    End Try

    Return ds

  End Function

  ''' ------------------------------------------------------------
  ''' <summary>
  ''' byte配列を圧縮する</summary>
  ''' <param name="data">圧縮するbyte()</param>
  ''' <returns>圧縮されたbyte()</returns>
  ''' ------------------------------------------------------------
  Private Function Compress(ByVal data As Byte()) As Byte()

    ' The DeflateStream is opened with leaveOpen True, so closing it writes the final compressed
    ' block into the MemoryStream without closing that stream. ToArray still works after the
    ' MemoryStream itself is closed.
    Dim ds As New MemoryStream()
    Dim cs As New System.IO.Compression.DeflateStream(ds, System.IO.Compression.CompressionMode.Compress, True)

    ' data must not be Nothing; BinarySerialize always passes the array from ms.ToArray.
    cs.Write(data, 0, data.Length)

    ' Deflateストリームを閉じる
    cs.Close()
    ' 圧縮におけるフッタ情報がコールされ、ストリームMemoryStreamに書き込まれる
    ds.Close()

    Return ds.ToArray()

  End Function

  ''' ------------------------------------------------------------
  ''' <summary>
  ''' byte配列を解凍する</summary>
  ''' <param name="data">圧縮されたbyte()</param>
  ''' <returns>解凍したbyte()</returns>
  ''' ------------------------------------------------------------
  Private Function Decompress(ByVal data As Byte()) As Byte()

    ' Reads the DeflateStream in chunks into a MemoryStream until Read returns 0.
    Dim ds As New MemoryStream()
    Dim csInput As New MemoryStream(data)
    Dim cs As New System.IO.Compression.DeflateStream(csInput, System.IO.Compression.CompressionMode.Decompress)

    ' データを読み込むためのバッファを初期化
    Dim buffer() As Byte
    ' The buffer is half the compressed length, kept between 1,024 and 131,072 bytes. For example,
    ' 10,000 input bytes give 5,000; 500 bytes give 250, raised to 1,024; 1,000,000 bytes give
    ' 500,000, lowered to 131,072.
    Dim bufferSize As Integer = CInt(data.Length / 2)
    ' バッファサイズの上下限を設定する
    If bufferSize < 1024 Then
      bufferSize = 1024
    ElseIf bufferSize > 128 * 1024 Then
      bufferSize = 128 * 1024
    End If

    ReDim buffer(bufferSize - 1)

    While (True)
      ' Read can return fewer bytes than requested before the end, so only readSize bytes are
      ' written each time; 0 means the stream is exhausted.
      Dim readSize As Integer = cs.Read(buffer, 0, buffer.Length)
      If readSize = 0 Then
        ' ストリームの終端に達した
        Exit While
      End If
      ds.Write(buffer, 0, readSize)
    End While

    ' Deflateストリームを閉じる
    cs.Close()
    csInput.Close()
    ds.Close()

    ' ToArray returns the full contents even though the stream was closed above.
    Return ds.ToArray()
  End Function

  ''' ------------------------------------------------------------
  ''' <summary>
  ''' DataSetをファイル出力（XML）する（DB2CSV_V2.0用）</summary>
  ''' <param name="ds">出力対象のDataSet</param>
  ''' <param name="str">付加文字列</param>
  ''' ------------------------------------------------------------
  Private Sub WriteDataSet(ByVal ds As DataSet, Optional ByVal str as String = "")
    ' Writes the DataSet as XML to a timestamped file name relative to the current working
    ' directory.
    Dim fname As String = GetFileName(str)
    WriteXML(fname, ds)
  End Sub
  ''' ------------------------------------------------------------
  ''' <summary>
  ''' DataSet出力用ファイル名の編集（DB2CSV_V2.0用）</summary>
  ''' <param name="str">付加文字列</param>
  ''' ------------------------------------------------------------
  Private Function GetFileName(Optional ByVal str as String = "") As String
    ' The name is Now.ToString() with "/" and ":" removed and spaces replaced by "_", then the
    ' milliseconds as three digits, then the optional suffix. The exact text depends on the
    ' current culture's date format. Now is read twice, so the milliseconds come from a second
    ' read.
    Return String.Format("{0}_{1}{2}.xml", Now.ToString().Replace("/", "").Replace(":", "").Replace(" ", "_"), Now.Millisecond.ToString("000"), str)
  End Function
  ''' ------------------------------------------------------------
  ''' <summary>
  ''' DataSetをファイル出力（XML）する（DB2CSV_V2.0用）</summary>
  ''' <param name="fname">ファイル名</param>
  ''' <param name="ds">出力対象のDataSet</param>
  ''' ------------------------------------------------------------
  Private Sub WriteXML(ByVal fname As String, ByVal ds As DataSet)
    ' XmlSerializer writes the whole DataSet through a StreamWriter, which creates or overwrites
    ' the file.
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(DataSet))
    Dim writer As TextWriter = New StreamWriter(fname)
    serializer.Serialize(writer, ds)
    writer.Close()
  End Sub

  ''' ------------------------------------------
  ''' <summary>
  ''' 応答結果本体
  ''' </summary>
  ''' ------------------------------------------
  Private Class DataAccessResult : Implements IDataAccessResult, IDataQueryResult, IDataNonQueryResult

    ''' <summary>
    ''' _dtStatus is the Status table taken out of the reply, and _dsStatus is the reply DataSet
    ''' left holding only the data tables.
    ''' </summary>
    Private ReadOnly _dtStatus As DataTable
    Private ReadOnly _dsStatus As DataSet

    ''' ------------------------------------------
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ds">データセット</param>
    ''' ------------------------------------------
    Sub New(ByVal ds As DataSet)
      ' A "Status" table is required. If it is missing the constructor throws ArgumentException,
      ' and a null ds fails on this lookup. DoAccess catches both.
      Dim statusIDX As Integer = ds.Tables.IndexOf("Status")
      If statusIDX = -1 Then
        Throw New ArgumentException("Status table NOT found")
      End If
      _dsStatus = ds
      _dtStatus = ds.Tables(statusIDX)
      ' With the Status table removed, Tables(0) is the first data table for FirstRow,
      ' UniqueResult and AffectedRowCount. The DataSet passed in is changed by this removal.
      ds.Tables.RemoveAt(statusIDX)
    End Sub


    ''' ------------------------------------------
    ''' <summary>
    ''' Status情報（内部用）
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property StatusTable As DataTable Implements IDataAccessResult.StatusTable
      Get
        ' Returns the table itself, not a copy; DoAccess rewrites its row 0 in place through this
        ' property.
        Return _dtStatus
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' データセット（内部用）
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property DataSet As DataSet Implements IDataAccessResult.DataSet
      Get
        Return _dsStatus
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' エラーメッセージ
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property ErrorMessage As String Implements IDataAccessResult.ErrorMessage
      Get
        ' Each status accessor reads only row 0 of the Status table.
        Return DBNullSafeToString(_dtStatus.Rows(0)("ErrorMessage"))
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' エラー種別
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property ErrorType As String Implements IDataAccessResult.ErrorType
      Get
        Return DBNullSafeToString(_dtStatus.Rows(0)("ErrorType"))
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' 結果コード
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property ResultCode As Integer Implements IDataAccessResult.ResultCode
      Get
        ' A missing or DBNull code reads as 0, the value DoAccess treats as success.
        Return DBNullSafeToInteger(_dtStatus.Rows(0)("ResultCode"))
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' 接続ID
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property SessionID As String Implements IDataAccessResult.SessionID
      Get
        ' IsOpened and every later request depend on this value, read from row 0.
        Return DBNullSafeToString(_dtStatus.Rows(0)("SessionID"))
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' SQLエラーコード
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property SQLErrorCode As String Implements IDataAccessResult.SQLErrorCode
      Get
        Return DBNullSafeToString(_dtStatus.Rows(0)("SQLErrorCode"))
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' SQLエラーメッセージ
    ''' </summary>
    ''' ------------------------------------------
    Public ReadOnly Property SQLErrorMessage As String Implements IDataAccessResult.SQLErrorMessage
      Get
        Return DBNullSafeToString(_dtStatus.Rows(0)("SQLErrorMessage"))
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' 応答データの先頭行
    ''' </summary>
    ''' <returns>先頭行データロー（応答データがない場合はNothing）</returns>
    ''' ------------------------------------------
    Public ReadOnly Property FirstRow As DataRow Implements IDataQueryResult.FirstRow
      Get
        ' Returns Nothing when there is no data table or the first one has no rows. Only Tables(0)
        ' is read, so later batch tables must be reached through DataSet.
        If DataSet.Tables.Count = 0 OrElse DataSet.Tables(0).Rows.Count = 0 Then
          Return Nothing
        Else
          Return DataSet.Tables(0).Rows(0)
        End If
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' 応答データの先頭行先頭カラムのデータ値
    ''' </summary>
    ''' <returns>先頭行先頭カラムのデータ値（応答データがない、もしくは取得できない場合はSystem.DBNull.Value）</returns>
    ''' ------------------------------------------
    Public ReadOnly Property UniqueResult As Object Implements IDataQueryResult.UniqueResult
      Get
        ' Returns DBNull, not Nothing, when there are no tables, no rows or no columns; otherwise
        ' returns the first cell of the first data table.
        If DataSet.Tables.Count = 0 OrElse DataSet.Tables(0).Rows.Count = 0 OrElse DataSet.Tables(0).Columns.Count = 0 Then
          Return DBNull.Value
        Else
          Return DataSet.Tables(0).Rows(0)(0)
        End If
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' 応答データのジョブ処理成功件数
    ''' </summary>
    ''' <returns>ジョブ処理成功件数</returns>
    ''' ------------------------------------------
    ReadOnly Property AffectedRowCount As Integer Implements IDataNonQueryResult.AffectedRowCount
      Get
        ' The parameterless form reads the count for the first batch entry.
        Return AffectedRowCount(0)
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' 応答データのジョブ処理成功件数
    ''' </summary>
    ''' <param name="Index">バッチ応答件数インデクス</param>
    ''' <returns>ジョブ処理成功件数</returns>
    ''' ------------------------------------------
    ReadOnly Property AffectedRowCount(ByVal Index As Integer) As Integer Implements IDataNonQueryResult.AffectedRowCount
      Get
        ' Index picks the data table of a batch entry, and the count is read from its row 0,
        ' column 0. For example, AffectedRowCount(1) reads Tables(1).Rows(0)(0), and DBNull there
        ' gives 0. The guard covers only having no tables or a column-less table; an out-of-range
        ' Index or an empty table with columns raises an exception.
        If DataSet.Tables.Count = 0 OrElse DataSet.Tables(Index).Columns.Count = 0 Then
          Return 0
        Else
          Return DBNullSafeToInteger(DataSet.Tables(Index).Rows(0)(0))
        End If
      End Get
    End Property

    ''' ------------------------------------------
    ''' <summary>
    ''' オブジェクトを表す文字列を取得します。
    ''' </summary>
    ''' <returns>オブジェクトを表す文字列</returns>
    ''' ------------------------------------------
    Public Overrides Function ToString() As String
      ' Concatenates the six status values on one line, with null strings showing as empty text,
      ' for example
      ' "DataAccessResult{SessionID:,ResultCode:0,ErrorType:,ErrorMessage:,SQLErrorCode:,SQLErrorMessage:}".
      Return Me.GetType().Name & "{SessionID:" & SessionID & _
      ",ResultCode:" & ResultCode & _
      ",ErrorType:" & ErrorType & _
      ",ErrorMessage:" & ErrorMessage & _
      ",SQLErrorCode:" & SQLErrorCode & _
      ",SQLErrorMessage:" & SQLErrorMessage & "}"

    End Function
  End Class

End Class
