''' <summary>
''' デバック,インフォ,ウォーン,エラー,フェータルのログを出力するインターフェース
''' </summary>
Public Interface IAppLog
    Inherits ICR4SLog
    ''' <summary>
    ''' Each level has a pair of overloads, and the second also takes the exception to log. Every
    ''' argument is typed Object, so callers may pass any value. Through ICR4SLog, an implementer
    ''' must also expose the five level flags and IsPerformanceEnabled.
    ''' </summary>
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    ''' <summary>
    ''' LogPFP takes no writer. The other four take sw ByRef, so an implementation can replace the
    ''' caller's variable.
    ''' </summary>
    Sub LogPFP(ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    Sub LogPFG(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    Sub LogPFE(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    Sub LogPFF(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    Sub LogPFS(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)

End Interface
