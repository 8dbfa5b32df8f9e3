Imports System.Data
Imports UTL2LO03.Logger


Public Class DataAccessor
    Implements IDisposable

    ''' <summary>
    ''' Normal makes New connect to DataAccessService and pass DataSets directly. Either binary mode
    ''' connects to DataAccessServiceB and sends compressed BinaryFormatter bytes. BinaryBinary sets
    ''' the DataSet RemotingFormat to Binary; BinaryXML sets it to Xml.
    ''' </summary>
    Public Enum AccessMode
        Normal
        BinaryXML
        BinaryBinary
    End Enum

    ''' <summary>
    ''' The operation codes run 0 to 5 in this order: open, close, commit, rollback, query,
    ''' nonquery. They are sent to the service as ProcType, so changing the order or the start value
    ''' changes what the service receives. GetProcTypeString maps them back to names, but only for
    ''' log text.
    ''' </summary>
    Private Const PROC_OPEN As Integer = 0
    Private Const PROC_CLOSE As Integer = PROC_OPEN + 1
    Private Const PROC_COMMIT As Integer = PROC_CLOSE + 1
    Private Const PROC_ROLLBACK As Integer = PROC_COMMIT + 1
    Private Const PROC_QUERY As Integer = PROC_ROLLBACK + 1
    Private Const PROC_NONQUERY As Integer = PROC_QUERY + 1

    ''' <summary>
    ''' These values are sent to ServiceB with each call and tested in BinarySerialize.
    ''' GetBinaryType returns BINARY_BINARY (2) only for AccessMode.BinaryBinary and BINARY_XML (1)
    ''' in every other case.
    ''' </summary>
    Private Const BINARY_XML As Integer = 1
    Private Const BINARY_BINARY As Integer = BINARY_XML + 1

    ''' <summary>
    ''' DoAccess looks for this text inside the message of any exception it catches. A message box
    ''' is shown only on an exact substring match.
    ''' </summary>
    Private Const HTTP_ERR_400 As String = "HTTP ステータス 400: Bad Request で要求が失敗しました。"
    ''' <summary>
    ''' New assigns exactly one of Service and ServiceB, chosen by the access mode at construction.
    ''' DoAccess reads the mode again from the private active_kanriInfo copy. Nothing shown changes
    ''' that copy after New, so the branch always matches the proxy that was created.
    ''' </summary>
    Private Service As UTL3AS01.DataAccessService.DataAccessService = Nothing
    Private ServiceB As UTL3AS01.DataAccessServiceB.DataAccessServiceB = Nothing


    ''' <summary>
    ''' Wraps a DataSet that carries a "Status" table. The status values come from row 0 of that
    ''' table, and the remaining tables are exposed as query or non-query results.
    ''' </summary>
    Private Class DataAccessResult
        Implements IDataAccessResult, IDataQueryResult, IDataNonQueryResult

        Private ReadOnly _dtStatus As DataTable
        Private ReadOnly _dsStatus As System.Data.DataSet

        Public Sub New(ds As System.Data.DataSet)
            ' The table is looked up by name, and -1 means it is missing. The table is then
            ' removed from the same DataSet object it came from. For example, [Status, T0] becomes
            ' DataSet [T0] plus StatusTable Status. As a result Tables(0) is always the first data
            ' table, which FirstRow, UniqueResult and AffectedRowCount rely on.
            Dim index As Integer = ds.Tables.IndexOf("Status")
            If index = -1 Then
                Throw New ArgumentException("Status table NOT found")
            Else
                Me._dsStatus = ds
                Me._dtStatus = ds.Tables(index)
                ds.Tables.RemoveAt(index)
            End If
        End Sub

        Public ReadOnly Property StatusTable() As DataTable Implements IDataAccessResult.StatusTable
            Get
                Return Me._dtStatus
            End Get
        End Property

        Public ReadOnly Property DataSet As System.Data.DataSet Implements IDataAccessResult.DataSet
            Get
                Return Me._dsStatus
            End Get
        End Property

        ''' <summary>
        ''' Every status property reads row 0, so a Status table with no rows makes these getters
        ''' throw. A DBNull or Nothing cell becomes Nothing for the string properties and 0 for
        ''' ResultCode.
        ''' </summary>
        Public ReadOnly Property ErrorMessage() As String Implements IDataAccessResult.ErrorMessage
            Get
                Return DataAccessor.DBNullSafeToString(Me._dtStatus.Rows(0)("ErrorMessage"))
            End Get
        End Property

        Public ReadOnly Property ErrorType() As String Implements IDataAccessResult.ErrorType
            Get
                Return DataAccessor.DBNullSafeToString(Me._dtStatus.Rows(0)("ErrorType"))
            End Get
        End Property

        Public ReadOnly Property ResultCode() As Integer Implements IDataAccessResult.ResultCode
            Get
                Return DataAccessor.DBNullSafeToInteger(Me._dtStatus.Rows(0)("ResultCode"))
            End Get
        End Property

        Public ReadOnly Property SessionID() As String Implements IDataAccessResult.SessionID
            Get
                Return DataAccessor.DBNullSafeToString(Me._dtStatus.Rows(0)("SessionID"))
            End Get
        End Property

        Public ReadOnly Property SQLErrorCode() As String Implements IDataAccessResult.SQLErrorCode
            Get
                Return DataAccessor.DBNullSafeToString(Me._dtStatus.Rows(0)("SQLErrorCode"))
            End Get
        End Property

        Public ReadOnly Property SQLErrorMessage() As String Implements IDataAccessResult.SQLErrorMessage
            Get
                Return DataAccessor.DBNullSafeToString(Me._dtStatus.Rows(0)("SQLErrorMessage"))
            End Get
        End Property

        ''' <summary>
        ''' Returns Nothing when no data table is left after Status was removed, or when the first
        ''' table has no rows.
        ''' </summary>
        Public ReadOnly Property FirstRow() As DataRow Implements IDataQueryResult.FirstRow
            Get
                If Me.DataSet.Tables.Count = 0 OrElse Me.DataSet.Tables(0).Rows.Count = 0 Then
                    Return Nothing
                Else
                    Return Me.DataSet.Tables(0).Rows(0)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns DBNull.Value, not Nothing, when the first table is missing, empty or has no
        ''' columns. Otherwise it returns cell (0,0) of the first table.
        ''' </summary>
        Public ReadOnly Property UniqueResult() As Object Implements IDataQueryResult.UniqueResult
            Get
                If Me.DataSet.Tables.Count = 0 OrElse _
                   Me.DataSet.Tables(0).Rows.Count = 0 OrElse _
                   Me.DataSet.Tables(0).Columns.Count = 0 Then
                    Return DBNull.Value
                Else
                    Return Me.DataSet.Tables(0).Rows(0)(0)
                End If
            End Get
        End Property

        ''' <summary>
        ''' Reads the count from the first data table.
        ''' </summary>
        Public ReadOnly Property AffectedRowCount() As Integer Implements IDataNonQueryResult.AffectedRowCount
            Get
                Return AffectedRowCount(0)
            End Get
        End Property

        ''' <summary>
        ''' Returns 0 when there are no data tables or the chosen table has no columns. Otherwise it
        ''' returns cell (0,0) through DBNullSafeToInteger, so a DBNull count reads as 0. If table 1
        ''' holds 3 in its first cell, AffectedRowCount(1) returns 3.
        ''' </summary>
        Public ReadOnly Property AffectedRowCount(Index As Integer) As Integer Implements IDataNonQueryResult.AffectedRowCount
            Get
                If Me.DataSet.Tables.Count = 0 OrElse Me.DataSet.Tables(Index).Columns.Count = 0 Then
                    Return 0
                Else
                    Return DataAccessor.DBNullSafeToInteger(Me.DataSet.Tables(Index).Rows(0)(0))
                End If
            End Get
        End Property

        ''' <summary>
        ''' Builds a one-line summary of the six status values. Null strings appear as empty text,
        ''' and ResultCode is concatenated as a number.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.GetType().Name & "{SessionID:" & Me.SessionID & ",ResultCode:" & Me.ResultCode & ",ErrorType:" & Me.ErrorType & ",ErrorMessage:" & Me.ErrorMessage & ",SQLErrorCode:" & Me.SQLErrorCode & ",SQLErrorMessage:" & Me.SQLErrorMessage & "}"
        End Function
    End Class

    ''' <summary>
    ''' Holds the result of the latest service call. Its SessionID is sent back on the next call,
    ''' and Close sets it to Nothing, which makes IsOpened False.
    ''' </summary>
    Private _LastResult As DataAccessResult
    Private active_kanriInfo As System.Collections.Hashtable
    ''' <summary>
    ''' Builds a fresh Hashtable holding only the listed keys, so later edits to the caller's table
    ''' do not reach this instance. When Nothing is passed, com_accessMode is never set, so
    ''' GetAccessMode returns Normal.
    ''' </summary>
    Public Sub New(_active_kanriInfo As System.Collections.Hashtable)
        If _active_kanriInfo Is Nothing Then
            Me.active_kanriInfo = New System.Collections.Hashtable
            Me.active_kanriInfo("com_licenceId") = String.Empty
            Me.active_kanriInfo("user_kanriUserId") = "DataAccessor.Disopose"
            Me.active_kanriInfo("user_kokyakuCd") = String.Empty
            Me.active_kanriInfo("kaisha_kokyakuCd") = String.Empty
            Me.active_kanriInfo("kaisha_siteaddress") = String.Empty
            Me.active_kanriInfo("active_appId") = Me.GetType.Namespace.ToString
        Else
            Me.active_kanriInfo = New System.Collections.Hashtable
            Me.active_kanriInfo("com_licenceId") = _active_kanriInfo("com_licenceId")
            Me.active_kanriInfo("user_kanriUserId") = _active_kanriInfo("user_kanriUserId")
            Me.active_kanriInfo("user_kokyakuCd") = _active_kanriInfo("user_kokyakuCd")
            Me.active_kanriInfo("kaisha_kokyakuCd") = _active_kanriInfo("kaisha_kokyakuCd")
            Me.active_kanriInfo("kaisha_siteaddress") = _active_kanriInfo("kaisha_siteaddress")
            Me.active_kanriInfo("active_appId") = _active_kanriInfo("active_appId")
            Me.active_kanriInfo("com_accessMode") = _active_kanriInfo("com_accessMode")
        End If

        ' The access mode is read once here to pick the proxy. SuperWebServiceConnector receives
        ' the copied Hashtable along with the service name.
        If DataAccessor.GetAccessMode(Me.active_kanriInfo) = AccessMode.Normal Then
            AppLog.LogPFP(Me.GetType.FullName, "New", "->UTL2BW01.SuperWebServiceConnector.getWebService('DataAccessService')")
            Service = CType(SuperWebServiceConnector.getWebService("DataAccessService", Me.active_kanriInfo), UTL3AS01.DataAccessService.DataAccessService)
        Else
            AppLog.LogPFP(Me.GetType.FullName, "New", "->UTL2BW01.SuperWebServiceConnector.getWebService('DataAccessServiceB')")
            ServiceB = CType(SuperWebServiceConnector.getWebService("DataAccessServiceB", Me.active_kanriInfo), UTL3AS01.DataAccessServiceB.DataAccessServiceB)
        End If
    End Sub

    ''' <summary>
    ''' A missing key returns Normal. Only the exact strings "BinaryXml" and "BinaryBinary" select
    ''' the binary modes. Any other value, including the String.Empty that SetAccessMode writes for
    ''' Normal, also returns Normal.
    ''' </summary>
    Public Shared Function GetAccessMode(_active_kanriInfo As System.Collections.Hashtable) As AccessMode
        Dim retMode As AccessMode = AccessMode.Normal

        If _active_kanriInfo("com_accessMode") Is Nothing Then
            Return retMode
        End If

        If CStr(_active_kanriInfo("com_accessMode")) = "BinaryXml" Then
            retMode = AccessMode.BinaryXML
        ElseIf CStr(_active_kanriInfo("com_accessMode")) = "BinaryBinary" Then
            retMode = AccessMode.BinaryBinary
        End If

        Return retMode
    End Function

    ''' <summary>
    ''' Writes the string form that GetAccessMode recognises and returns the mode that was set
    ''' before, so a caller can restore it. New copies the Hashtable, so the change only affects
    ''' DataAccessor instances constructed from this table afterwards.
    ''' </summary>
    Public Shared Function SetAccessMode(ByRef _active_kanriInfo As System.Collections.Hashtable, ByVal mode As AccessMode) As AccessMode
        Dim prevMode As AccessMode = DataAccessor.GetAccessMode(_active_kanriInfo)

        Select Case mode
            Case AccessMode.BinaryXML
                _active_kanriInfo("com_accessMode") = "BinaryXml"
            Case AccessMode.BinaryBinary
                _active_kanriInfo("com_accessMode") = "BinaryBinary"
            Case Else
                _active_kanriInfo("com_accessMode") = String.Empty
        End Select
        ' Logs the new mode under a fixed class-name string rather than this type's name.
        AppLog.LogPFP("UTL2WC01.DataAccessor", System.Reflection.MethodBase.GetCurrentMethod().Name, "AccessMode=" & System.Enum.GetName(GetType(AccessMode), mode))

        Return prevMode
    End Function

    Private Function GetBinaryType() As Integer
        If DataAccessor.GetAccessMode(Me.active_kanriInfo) = AccessMode.BinaryBinary Then
            Return BINARY_BINARY
        Else
            Return BINARY_XML
        End If
    End Function

    ''' <summary>
    ''' Nothing before the first call and after Close. Otherwise it holds whatever DoAccess or Close
    ''' stored last, including error results.
    ''' </summary>
    ReadOnly Property LastResult() As IDataAccessResult
        Get
            Return Me._LastResult
        End Get
    End Property

    ''' <summary>
    ''' Nothing when there is no last result, and also when the last status row holds DBNull for
    ''' SessionID.
    ''' </summary>
    ReadOnly Property SessionID() As String
        Get
            If Me._LastResult Is Nothing Then
                Return Nothing
            Else
                Return Me._LastResult.SessionID
            End If
        End Get
    End Property

    ''' <summary>
    ''' True whenever the latest stored result carries a session ID. This covers results from
    ''' queries and commits as well as Open.
    ''' </summary>
    ReadOnly Property IsOpened() As Boolean
        Get
            Return Me.SessionID IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' An empty batch makes no service call and leaves _LastResult untouched. It returns a fresh
    ''' success result carrying the current session ID.
    ''' </summary>
    Private Function DoAccess(ProcType As Integer, Batch As BatchSqlInfo) As DataAccessResult
        If Batch.Count = 0 Then
            'バッチにSqlIDが含まれていない場合
            Return Me.createDefaultSuccessResult(Me.SessionID)
        Else
            ' Builds parallel arrays with one slot per batch entry. Each entry's named-parameter
            ' table is added to one DataSet and renamed to its position as text ("0", "1", …),
            ' matching the position of its SqlID.
            Dim Length As Integer = Batch.Count - 1
            Dim SqlIDArray(Length) As String
            Dim SqlArgsArray(Length)() As Object

            Dim NamedParamsSet As New DataSet()
            Try
                For i As Integer = 0 To Length
                    SqlIDArray(i) = Batch(i).SqlID
                    SqlArgsArray(i) = Batch(i).SqlArgs

                    NamedParamsSet.Tables.Add(Batch.NamedParams(i))
                    NamedParamsSet.Tables(i).TableName = i
                Next
            Catch ex As Exception
                AppLog.Error(Me.GetType.FullName, Me.active_kanriInfo("user_kanriUserId"), ex.Message)
            End Try

            Return DoAccess(ProcType, SqlIDArray, SqlArgsArray, NamedParamsSet)
        End If

    End Function

    ''' <summary>
    ''' Wraps a single call as one-element arrays. DataSet.Tables.Add throws if the table already
    ''' belongs to another DataSet. For this reason the public overloads pass Params.Copy() or a
    ''' newly built table, which also keeps the caller's table out of this DataSet.
    ''' </summary>
    Private Function DoAccess(ProcType As Integer, SqlID As String, SqlArgs() As Object, NamedParams As DataTable) As DataAccessResult
        Dim dsParams As New DataSet
        dsParams.Tables.Add(NamedParams)

        Return DoAccess(ProcType, New String() {SqlID}, New Object()() {SqlArgs}, dsParams)
    End Function

    ''' <summary>
    ''' All service calls end here. The response is wrapped in a DataAccessResult and stored in
    ''' _LastResult, and that field is returned on both the success path and the failure path.
    ''' </summary>
    Private Function DoAccess(ProcType As Integer, SqlID() As String, SqlArgs()() As Object, NamedParams As DataSet) As DataAccessResult
        Dim guid_IN As Object = Nothing
        Dim guid As Object = Nothing

        AppLog.LogPFS(guid_IN, Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "ProcType=" & Me.GetProcTypeString(ProcType))


        ' Gives every parameter table at least one column. For example, the New DataTable() sent
        ' by ExecuteQuery(SqlInfo) gains a "dummy" column. This loop runs outside the Try, so it
        ' modifies the copies created by the public overloads.
        If NamedParams IsNot Nothing Then
            For Each dt As DataTable In NamedParams.Tables
                If dt.Columns.Count = 0 Then dt.Columns.Add("dummy")
            Next
        End If

        Try

            If SqlID IsNot Nothing Then
                For Each S As String In SqlID
                    AppLog.Info(Me.active_kanriInfo("active_appId"), Me.active_kanriInfo("user_kanriUserId"), "SQLID : " & S)
                    AppLog.LogPFP(Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "SQLID=" + S)
                Next
            End If

            ' Normal mode sends the DataSet as is, together with the session ID from the previous
            ' result.
            If DataAccessor.GetAccessMode(Me.active_kanriInfo) = AccessMode.Normal Then
                AppLog.LogPFG(guid, Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "->Service.DoAccess()")

                Me._LastResult = New DataAccessResult(Me.Service.DoAccess(ProcType, Me.SessionID, SqlID, SqlArgs, NamedParams))

                AppLog.LogPFF(guid, Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "->Service.DoAccess()")
            Else
                ' In binary mode the parameters go out as compressed bytes and the reply is
                ' decompressed and deserialized. If BinaryDeserialize returns Nothing, the
                ' DataAccessResult constructor fails on ds.Tables and the Catch below handles it.
                Dim BinaryType As Integer = GetBinaryType()

                AppLog.LogPFG(guid, Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "->ServiceB.DoAccess() binaryType=" & BinaryType)

                Me._LastResult = New DataAccessResult(Me.BinaryDeserialize(BinaryType, Me.ServiceB.DoAccess(ProcType, BinaryType, Me.active_kanriInfo("user_kanriUserId").ToString, Me.SessionID, SqlID, SqlArgs, Me.BinarySerialize(BinaryType, NamedParams))))

                AppLog.LogPFF(guid, Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "->ServiceB.DoAccess()")
            End If


            ' When the server reports a nonzero code, the result is passed through
            ' DataAccessResultException and its Result is stored. The exception object is created
            ' here but not thrown.
            If Me._LastResult.ResultCode <> 0 Then
                Dim DBAEx As DataAccessResultException = New DataAccessResultException(Me._LastResult)
                Me._LastResult = DBAEx.Result
            End If
        Catch ex As Exception

            ' _LastResult is not cleared at entry, so here it can be the result of an earlier
            ' call. If there is none, a Status table is built with code 1, the exception type and
            ' message, and a null session. If the stored code is 0, its row is replaced with code
            ' 1 and the same session ID. A nonzero stored status is left as it is.
            Dim DBAEx As DataAccessResultException

            If Me._LastResult Is Nothing Then
                Dim dsResult As New DataSet("Result")
                Dim dtStatus As New DataTable("Status")
                dtStatus.Columns.Add("SessionID", GetType(System.String))
                dtStatus.Columns.Add("ResultCode", GetType(System.Int32))
                dtStatus.Columns.Add("ErrorType", GetType(System.String))
                dtStatus.Columns.Add("ErrorMessage", GetType(System.String))
                dtStatus.Columns.Add("SQLErrorCode", GetType(System.String))
                dtStatus.Columns.Add("SQLErrorMessage", GetType(System.String))
                ' Rows.Add with four values fills the first four columns in order. SQLErrorCode
                ' and SQLErrorMessage stay DBNull and read back as Nothing.
                dtStatus.Rows.Add(Nothing, 1, ex.GetType.FullName, ex.Message)
                dsResult.Tables.Add(dtStatus)

                Me._LastResult = New DataAccessResult(dsResult)
            Else
                If Me._LastResult.StatusTable.Rows(0).Item("ResultCode").ToString = "0" Then
                    Dim sid As String = Me._LastResult.SessionID
                    ' Removing and re-adding the row keeps a single row at index 0 that carries
                    ' the error. The session is kept, so after a previous success with session "S"
                    ' the row becomes ("S", 1, type, message) and IsOpened stays True.
                    Me._LastResult.StatusTable.Rows.RemoveAt(0)
                    Me._LastResult.StatusTable.Rows.Add(sid, 1, ex.GetType.FullName, ex.Message)
                    Me._LastResult.StatusTable.AcceptChanges()
                End If
            End If

            DBAEx = New DataAccessResultException(Me._LastResult)
            Me._LastResult = DBAEx.Result
            AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)

            ' The message box is extra to the returned error result and does not stop the method
            ' from returning.
            If ex.Message.IndexOf(HTTP_ERR_400) >= 0 Then
                MsgBox("通信エラーが発生しました。" & vbNewLine & "再度、操作を行ってください。", MsgBoxStyle.OkOnly, "エラー")
            End If
        End Try
        ' Reached on both the success and failure paths, because the Catch does not rethrow.
        AppLog.LogPFE(guid_IN, Me.GetType.FullName, System.Reflection.MethodBase.GetCurrentMethod().Name, "ProcType=" & Me.GetProcTypeString(ProcType))
        Return Me._LastResult
    End Function

    ''' <summary>
    ''' Close runs first so an open session is ended while the proxy still exists. An error from
    ''' Close is only logged, and the Finally block disposes whichever proxy was created either way.
    ''' </summary>
    Sub Dispose() Implements IDisposable.Dispose
        Try

            Me.Close()

        Catch ex As Exception
            AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)
        Finally
            If Me.Service IsNot Nothing Then
                Me.Service.Dispose()
            End If

            If Me.ServiceB IsNot Nothing Then
                Me.ServiceB.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Used only for log text. Any code outside 0 to 5 gives an empty string.
    ''' </summary>
    Private Function GetProcTypeString(ProcType As Integer) As String
        Select Case ProcType
            Case DataAccessor.PROC_QUERY
                Return "PROC_QUERY"
            Case DataAccessor.PROC_NONQUERY
                Return "PROC_NONQUERY"
            Case DataAccessor.PROC_OPEN
                Return "PROC_OPEN"
            Case DataAccessor.PROC_CLOSE
                Return "PROC_CLOSE"
            Case DataAccessor.PROC_COMMIT
                Return "PROC_COMMIT"
            Case DataAccessor.PROC_ROLLBACK
                Return "PROC_ROLLBACK"
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Close clears _LastResult whenever a session was open, so the open request always goes out
    ''' with SessionID Nothing.
    ''' </summary>
    Function Open() As IDataAccessResult
        Me.Close()

        Return Me.DoAccess(PROC_OPEN, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
    End Function

    ''' <summary>
    ''' Sends the current session ID. The only state it changes is _LastResult, through DoAccess.
    ''' </summary>
    Function Commit() As IDataAccessResult

        Return Me.DoAccess(PROC_COMMIT, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))

    End Function

    ''' <summary>
    ''' DoAccess handles its own service errors. This Catch therefore only sees exceptions raised
    ''' outside DoAccess's Try or inside its Catch, and then it reports success with the current
    ''' session.
    ''' </summary>
    Function Rollback() As IDataAccessResult
        Try
            Return Me.DoAccess(PROC_ROLLBACK, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
        Catch ex As Exception
            AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)

            Return Me.createDefaultSuccessResult(Me.SessionID)
        End Try
    End Function

    ''' <summary>
    ''' A service call is made only while a session is open. The Finally block clears _LastResult
    ''' even after a successful close, so afterwards LastResult and SessionID are Nothing while the
    ''' returned object still describes the close.
    ''' </summary>
    Function Close() As IDataAccessResult
        If Me.IsOpened Then
            Try
                Return Me.DoAccess(PROC_CLOSE, CType(Nothing, String()), CType(Nothing, Object()()), CType(Nothing, DataSet))
            Catch ex As Exception
                AppLog.Error(Me.GetType.Namespace, Me.active_kanriInfo("user_kanriUserId"), ex.Message)

                Return Me.createDefaultSuccessResult(Nothing)
            Finally
                Me._LastResult = Nothing
            End Try
        Else
            Return Me.createDefaultSuccessResult(Nothing)
        End If
    End Function

    ''' <summary>
    ''' The SqlID-only overloads wrap the ID in a SQLInfo with no positional arguments and forward
    ''' to the SQLInfo overloads below.
    ''' </summary>
    Function ExecuteQuery(SqlID As String) As IDataQueryResult
        Return Me.ExecuteQuery(New SQLInfo(SqlID, New Object() {}))
    End Function

    Function ExecuteQuery(SqlID As String, Params As DataTable) As IDataQueryResult
        Return Me.ExecuteQuery(New SQLInfo(SqlID, New Object() {}), Params)
    End Function

    Function ExecuteQuery(SqlID As String, Params As DataRow) As IDataQueryResult
        Return Me.ExecuteQuery(New SQLInfo(SqlID, New Object() {}), Params)
    End Function

    Function ExecuteQuery(SqlID As String, ParamNames() As String, ParamValues() As Object) As IDataQueryResult
        Return Me.ExecuteQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues)
    End Function

    Function ExecuteQuery(SqlID As String, ParamNames() As String, ParamValues() As Object, ParamTypes() As Type) As IDataQueryResult
        Return Me.ExecuteQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues, ParamTypes)
    End Function

    ''' <summary>
    ''' Each SQLInfo overload builds or copies its own named-parameter table before calling
    ''' DoAccess. The DataTable form uses Copy(), so the caller's table is never moved, renamed or
    ''' given a dummy column.
    ''' </summary>
    Function ExecuteQuery(SqlInfo As SQLInfo) As IDataQueryResult
        Return Me.DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, New DataTable())
    End Function

    Function ExecuteQuery(SqlInfo As SQLInfo, Params As DataTable) As IDataQueryResult
        Return Me.DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, Params.Copy())
    End Function

    Function ExecuteQuery(SqlInfo As SQLInfo, Params As DataRow) As IDataQueryResult
        Return Me.DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(Params))
    End Function

    Function ExecuteQuery(SqlInfo As SQLInfo, ParamNames() As String, ParamValues() As Object) As IDataQueryResult
        Return Me.DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues))
    End Function

    Function ExecuteQuery(SqlInfo As SQLInfo, ParamNames() As String, ParamValues() As Object, ParamTypes() As Type) As IDataQueryResult
        Return Me.DoAccess(PROC_QUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues, ParamTypes))
    End Function

    ''' <summary>
    ''' Runs every entry of the batch in one service call, using the batch form of DoAccess.
    ''' </summary>
    Public Function ExecuteQuery(Batch As BatchSqlInfo) As IDataQueryResult
        Return Me.DoAccess(PROC_QUERY, Batch)
    End Function

    ''' <summary>
    ''' Same shapes as ExecuteQuery but with the non-query code. Callers read the results through
    ''' AffectedRowCount.
    ''' </summary>
    Function ExecuteNonQuery(SqlID As String) As IDataNonQueryResult
        Return Me.ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}))
    End Function

    Function ExecuteNonQuery(SqlID As String, Params As DataTable) As IDataNonQueryResult
        Return Me.ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), Params)
    End Function

    Function ExecuteNonQuery(SqlID As String, Params As DataRow) As IDataNonQueryResult
        Return Me.ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), Params)
    End Function

    Function ExecuteNonQuery(SqlID As String, ParamNames() As String, ParamValues() As Object) As IDataNonQueryResult
        Return Me.ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues)
    End Function

    Function ExecuteNonQuery(SqlID As String, ParamNames() As String, ParamValues() As Object, ParamTypes() As Type) As IDataNonQueryResult
        Return Me.ExecuteNonQuery(New SQLInfo(SqlID, New Object() {}), ParamNames, ParamValues, ParamTypes)
    End Function

    ''' <summary>
    ''' An empty table is sent when no named parameters are given. DoAccess adds its dummy column
    ''' before the call.
    ''' </summary>
    Function ExecuteNonQuery(SqlInfo As SQLInfo) As IDataNonQueryResult
        Return Me.DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, New DataTable())
    End Function

    Function ExecuteNonQuery(SqlInfo As SQLInfo, Params As DataTable) As IDataNonQueryResult
        Return Me.DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, Params.Copy())
    End Function

    Function ExecuteNonQuery(SqlInfo As SQLInfo, Params As DataRow) As IDataNonQueryResult
        Return Me.DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(Params))
    End Function

    Function ExecuteNonQuery(SqlInfo As SQLInfo, ParamNames() As String, ParamValues() As Object) As IDataNonQueryResult
        Return Me.DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues))
    End Function

    Function ExecuteNonQuery(SqlInfo As SQLInfo, ParamNames() As String, ParamValues() As Object, ParamTypes() As Type) As IDataNonQueryResult
        Return Me.DoAccess(PROC_NONQUERY, SqlInfo.SqlID, SqlInfo.SqlArgs, NamedParamsUtils.createDataTable(ParamNames, ParamValues, ParamTypes))
    End Function

    ''' <summary>
    ''' An empty batch returns success without contacting the service.
    ''' </summary>
    Public Function ExecuteNonQuery(Batch As BatchSqlInfo) As IDataNonQueryResult
        Return Me.DoAccess(PROC_NONQUERY, Batch)
    End Function

    ''' <summary>
    ''' Nothing and DBNull both become Nothing, and any other value goes through ToString. An empty
    ''' string therefore stays empty and does not become Nothing.
    ''' </summary>
    Private Shared Function DBNullSafeToString(obj As Object) As String
        If obj Is Nothing OrElse obj Is System.DBNull.Value Then
            Return Nothing
        Else
            Return obj.ToString()
        End If
    End Function

    ''' <summary>
    ''' Nothing and DBNull both become 0. CInt throws on text that is not numeric, and it rounds
    ''' fractions to even, so CInt(2.5) gives 2.
    ''' </summary>
    Private Shared Function DBNullSafeToInteger(obj As Object) As Integer
        If obj Is Nothing OrElse obj Is System.DBNull.Value Then
            Return 0
        Else
            Return CInt(obj)
        End If
    End Function

    ''' <summary>
    ''' Builds the same six status columns that DoAccess builds on failure and adds the row
    ''' (SessionID, 0), leaving the rest DBNull. After the constructor removes Status the DataSet is
    ''' empty, so FirstRow is Nothing, UniqueResult is DBNull and AffectedRowCount is 0.
    ''' </summary>
    Private Shared Function createDefaultSuccessResult(SessionID As String) As DataAccessResult
        Dim dtSuccess As New System.Data.DataTable("Status")
        dtSuccess.Columns.Add("SessionID", GetType(System.String))
        dtSuccess.Columns.Add("ResultCode", GetType(System.Int32))
        dtSuccess.Columns.Add("ErrorType", GetType(System.String))
        dtSuccess.Columns.Add("ErrorMessage", GetType(System.String))
        dtSuccess.Columns.Add("SQLErrorCode", GetType(System.String))
        dtSuccess.Columns.Add("SQLErrorMessage", GetType(System.String))
        dtSuccess.Rows.Add(SessionID, 0)

        Dim dsSuccess As New System.Data.DataSet
        dsSuccess.Tables.Add(dtSuccess)

        Return New DataAccessResult(dsSuccess)
    End Function

    ''' <summary>
    ''' Sets RemotingFormat on the DataSet it is given, so the caller's DataSet is changed as well.
    ''' It then serializes with BinaryFormatter and deflates the bytes. A Nothing input, or any
    ''' error, returns Nothing after the error is logged.
    ''' </summary>
    Private Function BinarySerialize(ByVal binaryType As Integer, ByVal ds As DataSet) As Byte()
        Dim data As Byte() = Nothing

        Try
            If ds IsNot Nothing Then
                If DataAccessor.BINARY_BINARY = binaryType Then
                    ds.RemotingFormat = SerializationFormat.Binary
                Else
                    ds.RemotingFormat = SerializationFormat.Xml
                End If

                Using stream As New System.IO.MemoryStream
                    With New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                        .Serialize(stream, ds)
                        data = Me.Compress(stream.ToArray)
                    End With
                End Using
            End If
        Catch ex As Exception
            AppLog.Error(Me.GetType.FullName, Me.active_kanriInfo("user_kanriUserId"), System.Reflection.MethodBase.GetCurrentMethod().Name & ":" & ex.Message)
        End Try

        Return data
    End Function

    ''' <summary>
    ''' Inflates the bytes and then deserializes them back into a DataSet. A Nothing input returns
    ''' Nothing, and any failure is logged and also returns Nothing, which makes the caller's
    ''' DataAccessResult constructor fail.
    ''' </summary>
    Private Function BinaryDeserialize(ByVal binaryType As Integer, ByVal data As Byte()) As DataSet
        Dim ds As DataSet = Nothing

        Try
            If data IsNot Nothing Then
                data = Me.Decompress(data)

                Using stream As New System.IO.MemoryStream(data)
                    With New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                        ds = CType(.Deserialize(stream), DataSet)
                    End With
                End Using
            End If
        Catch ex As Exception
            AppLog.Error(Me.GetType.FullName, Me.active_kanriInfo("user_kanriUserId"), System.Reflection.MethodBase.GetCurrentMethod().Name & ":" & ex.Message)
        End Try

        Return ds
    End Function

    'Deflate 圧縮
    Private Function Compress(data As Byte()) As Byte()
        ' The output MemoryStream outlives the DeflateStream because leaveOpen is passed as True.
        Dim retVal As System.IO.MemoryStream = New System.IO.MemoryStream

        ' Closing the DeflateStream flushes its final block into retVal. Reading retVal before
        ' this Close would give truncated data.
        With New System.IO.Compression.DeflateStream(retVal, System.IO.Compression.CompressionMode.Compress, True)
            .Write(data, 0, data.Length)
            .Close()
        End With

        ' MemoryStream.ToArray still returns the contents after Close, so closing first is fine.
        retVal.Close()

        Return retVal.ToArray
    End Function

    'Deflate 展開
    Private Function Decompress(data As Byte()) As Byte()
        ' Inflates the whole input into retVal using a buffer sized from the input length.
        Dim retVal As System.IO.MemoryStream = New System.IO.MemoryStream
        Dim msInput As System.IO.MemoryStream = New System.IO.MemoryStream(data)

        Dim chunksize As Integer
        Dim readBuffer As Byte()

        With New System.IO.Compression.DeflateStream(msInput, System.IO.Compression.CompressionMode.Decompress)
            ' The buffer is half the input length, clamped to the range 1024 to 131072. For
            ' example, 600 bytes gives 300, raised to 1024; 10000 gives 5000; 1000000 gives
            ' 500000, capped at 131072. CInt rounds halves to even, so 2049 / 2 = 1024.5 becomes
            ' 1024.
            chunksize = CInt(data.Length / 2)

            If chunksize < 1024 Then
                chunksize = 1024
            ElseIf chunksize > 131072 Then
                chunksize = 131072
            End If

            ReDim readBuffer(chunksize - 1)

            Do
                Dim readcounter As Integer
                ' Read returns 0 only at the end of the compressed data. Until then each chunk is
                ' appended in order, so the output can be much larger than the buffer.
                readcounter = .Read(readBuffer, 0, readBuffer.Length)
                If readcounter = 0 Then Exit Do
                retVal.Write(readBuffer, 0, readcounter)
            Loop

            .Close()
        End With

        ' Like Compress, this relies on ToArray working after the MemoryStream is closed.
        msInput.Close()

        retVal.Close()

        Return retVal.ToArray
    End Function

End Class
