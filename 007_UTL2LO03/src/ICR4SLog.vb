''' <summary>
''' プロジェクト特有のログ機能を定義するインターフェース
''' </summary>
Public Interface ICR4SLog

    ''' <summary>
    ''' デバックログを使用するかどうか
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property IsDebugEnabled() As Boolean

    ''' <summary>
    ''' インフォログを使用するかどうか
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property IsInfoEnabled() As Boolean

    ''' <summary>
    ''' ウォーンログを使用するかどうか
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property IsWarnEnabled() As Boolean

    ''' <summary>
    ''' エラーログを使用するかどうか
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property IsErrorEnabled() As Boolean

    ''' <summary>
    ''' フェータルログを使用するかどうか
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property IsFatalEnabled() As Boolean

    ''' <summary>
    ''' PerformanceLogの出力レベルを指定します
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property IsPerformanceEnabled() As Boolean

End Interface
