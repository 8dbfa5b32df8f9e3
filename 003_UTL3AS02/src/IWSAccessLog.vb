''' <summary>
''' Declares the web-service access log. Each of the five level methods takes a screen ID, a user
''' ID, a web-service name and a web-service method, and each has an overload that also carries an
''' exception. The level checks come from ICR4SLog. Logger.WSAccessLog returns the one shared
''' implementation, which joins the four values with single spaces and writes the line through the
''' shared log4net logger at the level the caller picked.
''' </summary>
Public Interface IWSAccessLog
    Inherits ICR4SLog

    ''' <summary>
    ''' WSアクセスログを「画面ID ユーザID WS名 WSメソッド」の書式で出力する
    ''' </summary>
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

End Interface
