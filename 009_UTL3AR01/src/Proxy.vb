''' <summary>
''' Declares logging contracts: a base ICR4SLog exposing one enabled flag per level plus a
''' performance flag, and three derived interfaces whose Debug, Info, Warn, Error and Fatal
''' overloads differ in context: screen and user IDs with a web service name and method
''' (IWSAccessLog), with a message (IAppLog), or with both (IWSMessageLog). Every level has a form
''' with and without an Exception. Callers can test the matching flag before building arguments. All
''' arguments are Object, so formatting is left to implementations.
''' </summary>
Public Interface IWSAccessLog
    Inherits ICR4SLog

    ''' <summary>
    ''' Debug and Error are written in brackets; Error is a reserved word in Visual Basic, and the
    ''' brackets let both be used as member names.
    ''' </summary>
    Overloads Sub [Debug](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    ''' <summary>
    ''' The Exception overload adds the exception to the same four context arguments.
    ''' </summary>
    Overloads Sub [Debug](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Overloads Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Overloads Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Overloads Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Overloads Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Overloads Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Overloads Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)

    Overloads Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object)
    Overloads Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception)
End Interface

''' <summary>
''' Application log: screen and user IDs with a free message, no web service context.
''' </summary>
Public Interface IAppLog
    Inherits ICR4SLog

    ''' <summary>
    ''' Same level set as IWSAccessLog, with msg in place of the web service name and method.
    ''' </summary>
    Overloads Sub [Debug](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Overloads Sub [Debug](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Overloads Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Overloads Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Overloads Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Overloads Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    ''' <summary>
    ''' LogPFS, LogPFE, LogPFG and LogPFF take sw ByRef, so an implementation may replace the
    ''' caller's variable, which must be a variable rather than an expression.
    ''' </summary>
    Sub LogPFS(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    Sub LogPFE(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    ''' <summary>
    ''' LogPFP is the only one of these five without an sw argument.
    ''' </summary>
    Sub LogPFP(ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)

    Sub LogPFG(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    Sub LogPFF(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)

End Interface

''' <summary>
''' Combines both contexts: web service name and method plus a message, each level with and without
''' an Exception.
''' </summary>
Public Interface IWSMessageLog
    Inherits ICR4SLog

    Overloads Sub [Debug](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Overloads Sub [Debug](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Overloads Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Overloads Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Overloads Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)

    Overloads Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object)
    Overloads Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception)
End Interface

''' <summary>
''' Base for the three logging interfaces; it declares only read-only flags and no logging methods.
''' </summary>
Public Interface ICR4SLog
    ReadOnly Property IsDebugEnabled() As Boolean
    ReadOnly Property IsInfoEnabled() As Boolean
    ReadOnly Property IsWarnEnabled() As Boolean
    ReadOnly Property IsErrorEnabled() As Boolean
    ReadOnly Property IsFatalEnabled() As Boolean
    ''' <summary>
    ''' The performance flag sits beside the five level flags.
    ''' </summary>
    ReadOnly Property IsPerformanceEnabled As Boolean
End Interface
