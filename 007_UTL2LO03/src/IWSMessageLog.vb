''' <summary>
''' Webシ－のメ－ッセ－ジログを出力するインターフェース
''' </summary>
Public Interface IWSMessageLog

    ''' <summary>
    ''' Takes the same arguments as IWSAccessLog plus a message, and pairs each level with an
    ''' exception overload in the same way. Unlike IWSAccessLog, it does not inherit ICR4SLog, so
    ''' implementers need not expose the level flags.
    ''' </summary>
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    ''' <summary>
    ''' Every level repeats this two-overload shape, so adding a parameter means changing all ten
    ''' signatures.
    ''' </summary>
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

End Interface
