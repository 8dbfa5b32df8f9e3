''' <summary>
''' 非クエリー結果をもつ実行結果の基本機能を定義したインタフェース
''' </summary>
Public Interface IDataNonQueryResult
    Inherits IDataAccessResult

    ''' <summary>
    ''' 処理件数（AffectedRowCount(0)と等価）
    ''' </summary>
    ReadOnly Property AffectedRowCount() As Integer
    ''' <summary>
    ''' バッチ応答のIndex番目の処理件数
    ''' </summary>
    ReadOnly Property AffectedRowCount(ByVal Index As Integer) As Integer

End Interface
