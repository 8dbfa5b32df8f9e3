''' <summary>
''' Adds the single-value and first-row query results to the common result fields.
''' </summary>
Public Interface IDataQueryResult
    Inherits IDataAccessResult

    ''' <summary>
    ''' ユニークな結果データ（ExecuteScalar）
    ''' </summary>
    ReadOnly Property UniqueResult As Object

    ''' <summary>
    ''' 最初のレコードデータ（FillRow）
    ''' </summary>
    ReadOnly Property FirstRow As DataRow

End Interface
