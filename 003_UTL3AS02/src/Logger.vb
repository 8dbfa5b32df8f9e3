' Puts one log4net logger behind three static channels: AppLog for business-application lines, and
' WSAccessLog and WSMessageLog for web-service lines. Each channel is a private nested
' implementation, created once and returned by a shared read-only property. Every channel formats
' its arguments into a space-separated string and writes through the same _logger, so one log4net
' configuration controls all of them. The Configure overloads load that configuration, and those
' that take a dictionary first copy its pairs into process environment variables. AppLog also
' offers performance tracing, which runs only at DEBUG level and returns a Stopwatch to the caller
' through a ByRef argument.
Imports log4net
Imports log4net.Config
Imports System.IO
Imports System.Reflection
Imports System.Environment

Public Class Logger
    ''' <summary>
    ''' The one logger, named after this class. The static level properties and every nested
    ''' implementation use it, so its configured level decides what each channel writes.
    ''' </summary>
    Private Shared ReadOnly _logger As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' These three instances are built once when the type is initialized, and the channel
    ''' properties below always return these same objects.
    ''' </summary>
    Private Shared ReadOnly _AppLog As IAppLog = New AppLogImpl()
    Private Shared ReadOnly _WSAccessLog As IWSAccessLog = New WSAccessLogImpl()
    Private Shared ReadOnly _WSMessageLog As IWSMessageLog = New WSMessageLogImpl()

    ''' <summary>
    ''' The private constructor keeps callers from creating instances, so the class is reached only
    ''' through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Copies each key/value pair into the process environment as strings, and does nothing when
    ''' the dictionary is Nothing. The Configure overloads call it before XmlConfigurator, so the
    ''' configuration loaded next can refer to these values.
    ''' </summary>
    Private Shared Sub SetEnvVars(ByVal EnvVars As IDictionary)
        If EnvVars IsNot Nothing Then
            For Each key In EnvVars.Keys
                SetEnvironmentVariable(key.ToString(), EnvVars(key).ToString())
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads the log4net settings from the application's configuration file.
    ''' </summary>
    Public Shared Sub Configure()
        XmlConfigurator.Configure()
    End Sub


    ''' <summary>
    ''' The environment variables must be set first. If these two calls were reversed, log4net would
    ''' load its configuration before the values exist.
    ''' </summary>
    Public Shared Sub Configure(ByVal EnvVars As IDictionary)
        SetEnvVars(EnvVars)
        Configure()
    End Sub


    ''' <summary>
    ''' Reads the log4net settings from the given XML file instead of the application configuration
    ''' file.
    ''' </summary>
    Public Shared Sub Configure(ByVal ConfigFile As FileInfo)
        XmlConfigurator.Configure(ConfigFile)
    End Sub


    ''' <summary>
    ''' Uses the same order as the dictionary overload above: variables first, then the file-based
    ''' configuration.
    ''' </summary>
    Public Shared Sub Configure(ByVal ConfigFile As FileInfo, ByVal EnvVars As IDictionary)
        SetEnvVars(EnvVars)
        Configure(ConfigFile)
    End Sub


    ''' <summary>
    ''' Wraps the path in a FileInfo and delegates, so a string path behaves exactly like the
    ''' FileInfo overload.
    ''' </summary>
    Public Shared Sub Configure(ByVal ConfigPath As String)
        Configure(New FileInfo(ConfigPath))
    End Sub


    ''' <summary>
    ''' Goes through the FileInfo and dictionary overload, which keeps the
    ''' environment-before-configuration order.
    ''' </summary>
    Public Shared Sub Configure(ByVal ConfigPath As String, ByVal EnvVars As IDictionary)
        Configure(New FileInfo(ConfigPath), EnvVars)
    End Sub

    ''' <summary>
    ''' Channel for business-application lines laid out as screen ID, user ID and message. It also
    ''' holds the PF performance-trace methods.
    ''' </summary>
    Public Shared ReadOnly Property AppLog() As IAppLog
        Get
            Return _AppLog
        End Get
    End Property

    ''' <summary>
    ''' Channel for web-service access lines: screen ID, user ID, web-service name and method.
    ''' </summary>
    Public Shared ReadOnly Property WSAccessLog() As IWSAccessLog
        Get
            Return _WSAccessLog
        End Get
    End Property

    ''' <summary>
    ''' Channel for web-service message lines: the access-log fields followed by a message.
    ''' </summary>
    Public Shared ReadOnly Property WSMessageLog() As IWSMessageLog
        Get
            Return _WSMessageLog
        End Get
    End Property

#Region "以下はlog4net.ILog互換"
    ''' <summary>
    ''' These checks match log4net's ILog, so a caller can skip building a costly message when a
    ''' level is off.
    ''' </summary>
    Public Shared ReadOnly Property IsDebugEnabled() As Boolean
        Get
            Return _logger.IsDebugEnabled
        End Get
    End Property

    Public Shared ReadOnly Property IsErrorEnabled() As Boolean
        Get
            Return _logger.IsErrorEnabled
        End Get
    End Property

    Public Shared ReadOnly Property IsFatalEnabled() As Boolean
        Get
            Return _logger.IsFatalEnabled
        End Get
    End Property

    Public Shared ReadOnly Property IsInfoEnabled() As Boolean
        Get
            Return _logger.IsInfoEnabled
        End Get
    End Property

    Public Shared ReadOnly Property IsWarnEnabled() As Boolean
        Get
            Return _logger.IsWarnEnabled
        End Get
    End Property

    ''' <summary>
    ''' Performance logging has no level of its own. It follows DEBUG, the same level that guards
    ''' the LogPF methods.
    ''' </summary>
    Public Shared ReadOnly Property IsPerformanceEnabled() As Boolean
        Get
            Return _logger.IsDebugEnabled
        End Get
    End Property
#End Region

#Region "ネストした入れ子クラス"
    ''' <summary>
    ''' 以下のクラスは社内標準 CR4Sログ対応の実装です
    ''' </summary>
    Private Class DRANOLIXLogImpl
        Implements ICR4SLog

        ''' <summary>
        ''' Base class for the three channel implementations. It provides the ICR4SLog level checks
        ''' by reading the outer class's shared logger, which a nested class may access even though
        ''' it is private.
        ''' </summary>
        Public ReadOnly Property IsDebugEnabled() As Boolean Implements ICR4SLog.IsDebugEnabled
            Get
                Return _logger.IsDebugEnabled
            End Get
        End Property
        Public ReadOnly Property IsErrorEnabled() As Boolean Implements ICR4SLog.IsErrorEnabled
            Get
                Return _logger.IsErrorEnabled
            End Get
        End Property
        Public ReadOnly Property IsFatalEnabled() As Boolean Implements ICR4SLog.IsFatalEnabled
            Get
                Return _logger.IsFatalEnabled
            End Get
        End Property
        Public ReadOnly Property IsInfoEnabled() As Boolean Implements ICR4SLog.IsInfoEnabled
            Get
                Return _logger.IsInfoEnabled
            End Get
        End Property
        Public ReadOnly Property IsWarnEnabled() As Boolean Implements ICR4SLog.IsWarnEnabled
            Get
                Return _logger.IsWarnEnabled
            End Get
        End Property
        Public ReadOnly Property IsPerformanceEnabled() As Boolean Implements ICR4SLog.IsPerformanceEnabled
            Get
                Return Logger._logger.IsDebugEnabled
            End Get
        End Property

    End Class


    ''' <summary>
    ''' 以下のクラスは社内標準 CR4S業務アプリログ用のラッパー及び実装です。
    ''' </summary>
    Private Class AppLogImpl
        Inherits DRANOLIXLogImpl
        Implements IAppLog

        ''' <summary>
        ''' Joins the three values with single spaces. String.Format writes Nothing as an empty
        ''' string, so ("S1", Nothing, "saved") gives "S1  saved", with two spaces.
        ''' </summary>
        Private Function Format(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object) As String
            Return String.Format("{0} {1} {2}", screenId, userId, msg)
        End Function

        Public Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object) Implements IAppLog.Debug
            ' Debug is the only AppLog level checked here. The check avoids building the string
            ' when DEBUG is off. The other levels always format first and leave filtering to
            ' log4net.
            If _logger.IsDebugEnabled Then
                _logger.Debug(Format(screenId, userId, msg))
            End If
        End Sub

        Public Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception) Implements IAppLog.Debug
            If _logger.IsDebugEnabled Then
                _logger.Debug(Format(screenId, userId, msg), ex)
            End If
        End Sub

        Public Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object) Implements IAppLog.Error
            _logger.Error(Format(screenId, userId, msg))
        End Sub

        Public Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception) Implements IAppLog.Error
            ' The exception goes to log4net as a separate argument, so the layout prints it with
            ' the formatted text rather than inside it.
            _logger.Error(Format(screenId, userId, msg), ex)
        End Sub

        Public Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object) Implements IAppLog.Fatal
            _logger.Fatal(Format(screenId, userId, msg))
        End Sub

        Public Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception) Implements IAppLog.Fatal
            _logger.Fatal(Format(screenId, userId, msg), ex)
        End Sub

        Public Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object) Implements IAppLog.Info
            _logger.Info(Format(screenId, userId, msg))
        End Sub

        Public Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception) Implements IAppLog.Info
            _logger.Info(Format(screenId, userId, msg), ex)
        End Sub

        Public Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object) Implements IAppLog.Warn
            _logger.Warn(Format(screenId, userId, msg))
        End Sub

        Public Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception) Implements IAppLog.Warn
            _logger.Warn(Format(screenId, userId, msg), ex)
        End Sub
        ''' <summary>
        ''' Writes the start marker and, only when DEBUG is on, stores a running Stopwatch in the
        ''' caller's variable through ByRef sw. When DEBUG is off, sw keeps whatever it held before.
        ''' </summary>
        Public Sub LogPFS(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object) Implements IAppLog.LogPFS
            If _logger.IsDebugEnabled Then
                _logger.Debug(String.Format(",<PF-S>,{0} {1}(), ★Start★ {2}", className, funcName, msg))
                sw = Stopwatch.StartNew()
            End If

        End Sub

        ''' <summary>
        ''' Precondition: sw holds the Stopwatch set by LogPFS or LogPFG, because DirectCast expects
        ''' a Stopwatch. Both methods test the same level, so they stay paired as long as the level
        ''' does not change between the two calls.
        ''' </summary>
        Public Sub LogPFE(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object) Implements IAppLog.LogPFE
            If _logger.IsDebugEnabled Then
                Dim stpw As Stopwatch = DirectCast(sw, Stopwatch)
                stpw.Stop()
                Dim stpwValue As TimeSpan = stpw.Elapsed
                ' The elapsed time is printed from the TimeSpan's Minutes, Seconds and
                ' Milliseconds parts, zero-padded. For example, 65.25 seconds gives Minutes 1,
                ' Seconds 5 and Milliseconds 250, shown as "01:05.250".
                _logger.Debug(String.Format(",<PF-E>,{0} {1}(), ★End★ {2} elapsed time,{3:00}:{4:00}.{5:000}", _
                           className, funcName, msg, _
                           stpwValue.Minutes, stpwValue.Seconds, stpwValue.Milliseconds))
            End If

        End Sub

        ''' <summary>
        ''' Progress marker with no timing, so it needs no Stopwatch argument.
        ''' </summary>
        Public Sub LogPFP(ByVal className As Object, ByVal funcName As Object, ByVal msg As Object) Implements IAppLog.LogPFP
            If _logger.IsDebugEnabled Then
                _logger.Debug(String.Format(",<PF-P>,{0} {1}(), {2}", className, funcName, msg))
            End If

        End Sub
        ''' <summary>
        ''' Marks entry into a conditional branch and restarts timing from zero. It creates a new
        ''' Stopwatch when the caller has none; otherwise it calls Reset and then Start on the
        ''' existing one. Either way, time counted since an earlier LogPFS or LogPFG is discarded.
        ''' </summary>
        Public Sub LogPFG(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object) Implements IAppLog.LogPFG
            If _logger.IsDebugEnabled Then
                _logger.Debug(String.Format(",<PF-G>,{0} {1}(), Go!     {2}", className, funcName, msg))
                If sw Is Nothing Then
                    sw = Stopwatch.StartNew()
                Else
                    Dim stpw As Stopwatch = DirectCast(sw, Stopwatch)
                    stpw.Reset()
                    stpw.Start()
                End If
            End If

        End Sub
        ''' <summary>
        ''' Reports the time since the matching LogPFG, in the same minutes:seconds.milliseconds
        ''' layout as LogPFE. It stops the Stopwatch, so the next LogPFG on the same variable starts
        ''' counting from zero again.
        ''' </summary>
        Public Sub LogPFF(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object) Implements IAppLog.LogPFF
            If _logger.IsDebugEnabled Then
                Dim stpw As Stopwatch = DirectCast(sw, Stopwatch)
                stpw.Stop()
                Dim stpwValue As TimeSpan = stpw.Elapsed
                _logger.Debug(String.Format(",<PF-F>,{0} {1}(), Finish! {2}  elapsed time,{3:00}:{4:00}.{5:000}", _
                           className, funcName, msg, _
                           stpwValue.Minutes, stpwValue.Seconds, stpwValue.Milliseconds))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' 以下のクラスは社内標準 DRANOLIX WSアクセスログ用のラッパー及び実装です。
    ''' </summary>
    Private Class WSAccessLogImpl
        Inherits DRANOLIXLogImpl
        Implements IWSAccessLog

        ''' <summary>
        ''' Joins the four values with single spaces; for example, ("S1","U1","Svc","Get") gives "S1
        ''' U1 Svc Get".
        ''' </summary>
        Public Function Format(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object) As String
            Return String.Format("{0} {1} {2} {3}", screenId, userId, wsName, wsMethod)
        End Function

        Public Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object) Implements IWSAccessLog.Debug
            ' Unlike AppLog's Debug, this method formats without checking the level first, and
            ' log4net drops the line when DEBUG is off.
            _logger.Debug(Format(screenId, userId, wsName, wsMethod))
        End Sub

        Public Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception) Implements IWSAccessLog.Debug
            _logger.Debug(Format(screenId, userId, wsName, wsMethod), ex)
        End Sub

        Public Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object) Implements IWSAccessLog.Error
            _logger.Error(Format(screenId, userId, wsName, wsMethod))
        End Sub

        Public Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception) Implements IWSAccessLog.Error
            _logger.Error(Format(screenId, userId, wsName, wsMethod), ex)
        End Sub

        Public Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object) Implements IWSAccessLog.Fatal
            _logger.Fatal(Format(screenId, userId, wsName, wsMethod))
        End Sub

        Public Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception) Implements IWSAccessLog.Fatal
            _logger.Fatal(Format(screenId, userId, wsName, wsMethod), ex)
        End Sub

        Public Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object) Implements IWSAccessLog.Info
            _logger.Info(Format(screenId, userId, wsName, wsMethod))
        End Sub

        Public Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception) Implements IWSAccessLog.Info
            _logger.Info(Format(screenId, userId, wsName, wsMethod), ex)
        End Sub

        Public Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object) Implements IWSAccessLog.Warn
            _logger.Warn(Format(screenId, userId, wsName, wsMethod))
        End Sub

        Public Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal ex As Exception) Implements IWSAccessLog.Warn
            _logger.Warn(Format(screenId, userId, wsName, wsMethod), ex)
        End Sub

    End Class


    ''' <summary>
    ''' 以下のクラスは社内標準 DRANOLIX WSメッセージログ用のラッパー及び実装です。
    ''' </summary>
    Private Class WSMessageLogImpl
        Inherits DRANOLIXLogImpl
        Implements IWSMessageLog

        ''' <summary>
        ''' Uses the access-log layout with the message added as a fifth space-separated field.
        ''' </summary>
        Public Function Format(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object) As String
            Return String.Format("{0} {1} {2} {3} {4}", screenId, userId, wsName, wsMethod, msg)
        End Function

        Public Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object) Implements IWSMessageLog.Debug
            ' Like the access log, each level here formats the line every time and relies on
            ' log4net's own level filtering.
            _logger.Debug(Format(screenId, userId, wsName, wsMethod, msg))
        End Sub

        Public Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception) Implements IWSMessageLog.Debug
            _logger.Debug(Format(screenId, userId, wsName, wsMethod, msg), ex)
        End Sub

        Public Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object) Implements IWSMessageLog.Error
            _logger.Error(Format(screenId, userId, wsName, wsMethod, msg))
        End Sub

        Public Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception) Implements IWSMessageLog.Error
            _logger.Error(Format(screenId, userId, wsName, wsMethod, msg), ex)
        End Sub

        Public Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object) Implements IWSMessageLog.Fatal
            _logger.Fatal(Format(screenId, userId, wsName, wsMethod, msg))
        End Sub

        Public Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception) Implements IWSMessageLog.Fatal
            _logger.Fatal(Format(screenId, userId, wsName, wsMethod, msg), ex)
        End Sub

        Public Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object) Implements IWSMessageLog.Info
            _logger.Info(Format(screenId, userId, wsName, wsMethod, msg))
        End Sub

        Public Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception) Implements IWSMessageLog.Info
            _logger.Info(Format(screenId, userId, wsName, wsMethod, msg), ex)
        End Sub

        Public Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object) Implements IWSMessageLog.Warn
            _logger.Warn(Format(screenId, userId, wsName, wsMethod, msg))
        End Sub

        Public Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal wsName As Object, ByVal wsMethod As Object, ByVal msg As Object, ByVal ex As Exception) Implements IWSMessageLog.Warn
            _logger.Warn(Format(screenId, userId, wsName, wsMethod, msg), ex)
        End Sub
    End Class
#End Region

End Class
