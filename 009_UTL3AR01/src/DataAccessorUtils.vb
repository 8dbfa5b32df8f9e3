''' <summary>
''' Static shortcuts for one-off database calls: each overload creates a DataAccessor from a new
''' empty Hashtable, forwards its arguments unchanged to the accessor overload of the same shape,
''' and returns that result. Queries yield IDataQueryResult and non-queries IDataNonQueryResult; SQL
''' comes as an ID string, a SQLInfo or a BatchSqlInfo, and parameters as a DataTable, a DataRow or
''' parallel name, value and optional type arrays. Because every call builds and disposes its own
''' accessor, no two calls here share one, and unlike DBFuncs no caller Hashtable can be supplied.
''' </summary>
Public Class DataAccessorUtils
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, so only its Shared members
    ''' are reachable.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The Return expression is evaluated before the Using block disposes the accessor, so the
    ''' caller always receives a result whose accessor is already disposed.
    ''' </summary>
    Public Shared Function ExecuteQuery(ByVal SqlID As String) As IDataQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlID)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlID">SqlID</param>
    ''' <param name="Params">Paramsは Params(name).Value によって与えられる</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlID As String, ByVal Params As DataTable) As IDataQueryResult
        ' The DataTable is passed through as-is; nothing here checks its columns against the
        ' parameters the SQL expects.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlID, Params)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlID">SqlID</param>
    ''' <param name="Params">Paramsは Params(name).Value によって与えられる</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlID As String, ByVal Params As DataRow) As IDataQueryResult
        ' The DataRow goes straight to the accessor; this wrapper does not turn it into a table,
        ' although NamedParamsUtils.createDataTable(DataRow) can build a one-row table from one.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlID, Params)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlID">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlID As String, _
                                        ByVal ParamNames() As String, _
                                        ByVal ParamValues() As Object) As IDataQueryResult
        ' ParamNames(i) pairs with ParamValues(i); no length or null check happens here, so
        ' mismatched arrays reach the accessor unchanged.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlID, ParamNames, ParamValues)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlID">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <param name="ParamTypes">パラメータ型リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlID As String, _
                                        ByVal ParamNames() As String, _
                                        ByVal ParamValues() As Object, _
                                        ByVal ParamTypes() As System.Type) As IDataQueryResult
        ' The extra array lets a caller fix each parameter's type, the same three-array shape
        ' NamedParamsUtils.createDataTable accepts, instead of the type coming from the value
        ' alone.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlID, ParamNames, ParamValues, ParamTypes)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlInfo As SQLInfo) As IDataQueryResult
        ' SQLInfo carries the SqlID and its SqlArgs together and is forwarded as one object, so
        ' the accessor sees the same args array the caller filled in.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlInfo)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="Params">Paramsは Params(name).Value によって与えられる</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataTable) As IDataQueryResult
        ' Same as the SqlID form with a DataTable, except the SQL is named by a SQLInfo, whose
        ' SqlArgs are forwarded together with the table.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlInfo, Params)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="Params">Paramsは Params(name).Value によって与えられる</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataRow) As IDataQueryResult
        ' SQLInfo plus a DataRow; as with the other DataRow overloads, no conversion to a table
        ' happens before forwarding.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(SqlInfo, Params)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlInfo As SQLInfo, _
                                        ByVal ParamNames() As String, _
                                        ByVal ParamValues() As Object) As IDataQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' SQLInfo with parallel name and value arrays; whatever SqlArgs the SQLInfo holds is
            ' forwarded along with them.
            Return accessor.ExecuteQuery(SqlInfo, ParamNames, ParamValues)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <param name="ParamTypes">パラメータ型リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal SqlInfo As SQLInfo, _
                                        ByVal ParamNames() As String, _
                                        ByVal ParamValues() As Object, _
                                        ByVal ParamTypes() As System.Type) As IDataQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' The typed SQLInfo form; all four arguments reach the accessor in the order given,
            ' with no checks on their lengths.
            Return accessor.ExecuteQuery(SqlInfo, _
                                         ParamNames, _
                                         ParamValues, _
                                         ParamTypes)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="Batch">SqlID</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteQuery(ByVal Batch As BatchSqlInfo) As IDataQueryResult
        ' A BatchSqlInfo is handled in one accessor call, so everything in the batch runs within
        ' that single accessor's lifetime, unlike separate calls through this class.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteQuery(Batch)
        End Using
    End Function

    ''' <summary>
    ''' Non-query counterpart of the SqlID-only form; the returned IDataNonQueryResult likewise
    ''' comes back after its accessor is disposed.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal SqlID As String) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteNonQuery(SqlID)
        End Using
    End Function

    ''' <summary>
    ''' DataTable parameters for a non-query; as with the query version, nothing here validates the
    ''' table.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal SqlID As String, ByVal Params As DataTable) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteNonQuery(SqlID, Params)
        End Using
    End Function

    ''' <summary>
    ''' DataRow parameters for a non-query, forwarded without conversion to a table.
    ''' </summary>
    Public Shared Function ExecuteNonQuery(ByVal SqlID As String, ByVal Params As DataRow) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteNonQuery(SqlID, Params)
        End Using
    End Function
    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlID">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlID As String, _
                                           ByVal ParamNames() As String, _
                                           ByVal ParamValues() As Object) As IDataNonQueryResult
        ' Non-query with parallel name and value arrays; no length comparison happens here.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteNonQuery(SqlID, ParamNames, ParamValues)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlID">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <param name="ParamTypes">パラメータ型リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlID As String, _
                                           ByVal ParamNames() As String, _
                                           ByVal ParamValues() As Object, _
                                           ByVal ParamTypes() As System.Type) As IDataNonQueryResult
        ' Typed non-query; the types array is forwarded unchanged alongside names and values.
        Using accessor As New DataAccessor(New Hashtable)
            Return accessor.ExecuteNonQuery(SqlID, ParamNames, ParamValues, ParamTypes)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' SQLInfo non-query without extra parameters; only the SqlID and SqlArgs inside the
            ' SQLInfo are forwarded.
            Return accessor.ExecuteNonQuery(SqlInfo)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="Params">Paramsは Params(name).Value によって与えられる</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataTable) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' SQLInfo with a DataTable for a non-query, forwarded unchanged.
            Return accessor.ExecuteNonQuery(SqlInfo, Params)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="Params">Paramsは Params(name).Value によって与えられる</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, ByVal Params As DataRow) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' SQLInfo with a DataRow for a non-query, forwarded unchanged.
            Return accessor.ExecuteNonQuery(SqlInfo, Params)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, _
                                           ByVal ParamNames() As String, _
                                           ByVal ParamValues() As Object) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' SQLInfo with name and value arrays for a non-query; no length check happens here.
            Return accessor.ExecuteNonQuery(SqlInfo, ParamNames, ParamValues)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="SqlInfo">SqlID</param>
    ''' <param name="ParamNames">パラメータ名リスト</param>
    ''' <param name="ParamValues">パラメータ値リスト</param>
    ''' <param name="ParamTypes">パラメータ型リスト</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal SqlInfo As SQLInfo, _
                                           ByVal ParamNames() As String, _
                                           ByVal ParamValues() As Object, _
                                           ByVal ParamTypes() As System.Type) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' Fullest non-query form; SQLInfo, names, values and types are forwarded in that
            ' order.
            Return accessor.ExecuteNonQuery(SqlInfo, _
                                            ParamNames, _
                                            ParamValues, _
                                            ParamTypes)
        End Using
    End Function

    ''' <summary>
    ''' SqlIDに関連付けられた形態素文字列を取り出し、Sql を実行する
    ''' </summary>
    ''' <param name="Batch">SqlID</param>
    ''' <returns>実行結果セット</returns>
    ''' <remarks></remarks>
    Public Shared Function ExecuteNonQuery(ByVal Batch As BatchSqlInfo) As IDataNonQueryResult
        Using accessor As New DataAccessor(New Hashtable)
            ' Separate non-query calls here each get a fresh accessor, so statements that must run
            ' through one accessor need this batch overload or a DataAccessor held by the caller,
            ' as DBFuncs does.
            Return accessor.ExecuteNonQuery(Batch)
        End Using
    End Function
End Class
