''' <summary>
''' Webサービスのアクセスログを出力するインターフェース
''' </summary>
Public Interface IWSAccessLog
    Inherits ICR4SLog
    ''' <summary>
    ''' Identifies each entry by screen, user, web-service name and method, with no free-text
    ''' message, and every level has a second overload that adds an exception. Because it inherits
    ''' ICR4SLog, an implementer must also expose the five level flags and IsPerformanceEnabled.
    ''' </summary>
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    ''' <summary>
    ''' Error is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)
End Interface
