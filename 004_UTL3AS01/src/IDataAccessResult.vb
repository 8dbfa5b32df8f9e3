''' <summary>
''' A read-only view of a data-access call's outcome: the returned data, plus status, result code
''' and error details, with SQL errors held apart from general errors.
''' </summary>
Public Interface IDataAccessResult
    ''' <summary>
    ''' 処理状態を含むデータテーブル
    ''' </summary>
    ReadOnly Property StatusTable As DataTable

    ''' <summary>
    ''' 取得したデータセット
    ''' </summary>
    ReadOnly Property DataSet As DataSet

    ''' <summary>
    ''' セッションID
    ''' </summary>
    ReadOnly Property SessionID As String

    ''' <summary>
    ''' 処理結果のコード
    ''' </summary>
    ReadOnly Property ResultCode As Integer

    ''' <summary>
    ''' エラーのタイプ
    ''' </summary>
    ReadOnly Property ErrorType As String

    ''' <summary>
    ''' エラーのメッセージ
    ''' </summary>
    ReadOnly Property ErrorMessage As String

    ''' <summary>
    ''' SQLエラーコード
    ''' </summary>
    ReadOnly Property SQLErrorCode As String

    ''' <summary>
    ''' SQLエラーメッセージ
    ''' </summary>
    ReadOnly Property SQLErrorMessage As String

End Interface
