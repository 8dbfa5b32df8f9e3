''' <summary>
''' Declares the web-service message log, which adds a free message after the access-log fields.
''' Each level method takes a screen ID, user ID, web-service name, web-service method and message,
''' and has an overload that also carries an exception. Callers reach it through
''' Logger.WSMessageLog. Its implementation joins the five values with single spaces, so
''' ("S1","U1","Svc","Get","ok") becomes "S1 U1 Svc Get ok", and writes the line through the shared
''' log4net logger.
''' </summary>
Public Interface IWSMessageLog
    Inherits ICR4SLog

    ''' <summary>
    ''' WSメッセージログを「画面ID ユーザID WS名 WSメソッド メッセージ」の書式で出力する
    ''' </summary>
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

End Interface
