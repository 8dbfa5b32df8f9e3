''' <summary>
''' Level queries let callers skip building costly messages. In the shown implementation,
''' IsPerformanceEnabled follows the Debug level, because PF entries are written at Debug.
''' </summary>
Public Interface ICR4SLog

#Region "isXxxxEnabledの戻り値によって途中処理を行う可能性を許可する実装"
    ''' <summary>
    ''' DEBUG レベルが現在の Logger で有効かどうかを示す値を取得します。
    ''' </summary>
    ReadOnly Property IsDebugEnabled() As Boolean


    ''' <summary>
    ''' INFO レベルが現在の Logger で有効かどうかを示す値を取得します。
    ''' </summary>
    ReadOnly Property IsInfoEnabled() As Boolean


    ''' <summary>
    ''' WARN レベルが現在の Logger で有効かどうかを示す値を取得します。
    ''' </summary>
    ReadOnly Property IsWarnEnabled() As Boolean


    ''' <summary>
    ''' ERROR レベルが現在の Logger で有効かどうかを示す値を取得します。
    ''' </summary>
    ReadOnly Property IsErrorEnabled() As Boolean


    ''' <summary>
    ''' FATAL レベルが現在の Logger で有効かどうかを示す値を取得します。
    ''' </summary>
    ReadOnly Property IsFatalEnabled() As Boolean
#End Region
#Region "従来からのロガーライブラリ実装の同等のものは実装不要。パフォーマンスのみ提供"
    ''' <summary>
    ''' 処理パフォーマンスログが有効かどうかを示す値を取得します。
    ''' </summary>
    ReadOnly Property IsPerformanceEnabled() As Boolean
#End Region
End Interface
