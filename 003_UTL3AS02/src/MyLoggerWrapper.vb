Imports System.Reflection
Imports System.Diagnostics

''' <summary>
''' ロギングユーティリティクラス
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class MyLoggerWrapper

    ''' <summary>
    ''' デバッグ用ログ出力（パフォーマンス測定用）
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">メソッド名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>スタートログ出力（※計測開始）</remarks>
    Public Shared Sub DebugLogPFS(ByRef sw As Object, ByVal className As Object, _
        ByVal funcName As Object, ByVal msg As Object)

        '計測開始
        sw = Stopwatch.StartNew()

    End Sub
    ''' <summary>
    ''' デバッグ用ログ出力（パフォーマンス測定用）
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">メソッド名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>エンドログ出力（※計測終了）</remarks>
    Public Shared Sub DebugLogPFE(ByRef sw As Object, ByVal className As Object, _
        ByVal funcName As Object, ByVal msg As Object)

        ' sw must hold the Stopwatch made by DebugLogPFS or DebugLogPFG. Nothing fails at Stop,
        ' and any other object fails the conversion to Stopwatch.
        Dim sw2 As Stopwatch = sw

        '計測終了
        sw2.Stop()
        Dim elapsed As TimeSpan = sw2.Elapsed

    End Sub
    ''' <summary>
    ''' デバッグ用ログ出力（パフォーマンス測定用）
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">メソッド名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>処理中ログ出力（※計測（処理途中））</remarks>
    Public Shared Sub DebugLogPFP(ByVal className As Object, _
        ByVal funcName As Object, ByVal msg As Object)
    End Sub
    ''' <summary>
    ''' デバッグ用ログ出力（パフォーマンス測定用）
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">メソッド名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>ゲットログ出力（※計測（処理途中））</remarks>
    Public Shared Sub DebugLogPFG(ByRef sw As Object, ByVal className As Object, _
        ByVal funcName As Object, ByVal msg As Object)

        ' The first call with Nothing creates and starts the timer. Each later call restarts it
        ' from zero, so every measurement covers only the span since the previous call.
        If sw Is Nothing Then

            '計測開始
            sw = Stopwatch.StartNew()

        Else

            Dim sw2 As Stopwatch = sw

            '計測（処理途中）
            sw2.Reset()
            sw2.Start()

        End If

    End Sub
    ''' <summary>
    ''' デバッグ用ログ出力（パフォーマンス測定用）
    ''' </summary>
    ''' <param name="className">クラス名</param>
    ''' <param name="funcName">メソッド名</param>
    ''' <param name="msg">メッセージ</param>
    ''' <remarks>フィニッシュログ出力（※計測終了）</remarks>
    Public Shared Sub DebugLogPFF(ByRef sw As Object, ByVal className As Object, _
       ByVal funcName As Object, ByVal msg As Object)

        ' Same precondition as DebugLogPFE: sw must already hold a Stopwatch.
        Dim sw2 As Stopwatch = sw

        '計測終了
        sw2.Stop()
        Dim elapsed As TimeSpan = sw2.Elapsed

    End Sub

    ''' <summary>
    ''' デバッグログを出力する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogDebug(ByVal message As String)

        ' All one-argument overloads log under this fixed user string. Use the two-argument
        ' overload to tag a real user.
        LogDebug("XXXXXXXXXXXXXXXX", message)

    End Sub
    ''' <summary>
    ''' デバッグログを出力する
    ''' </summary>
    ''' <param name="logUser">ログユーザー</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogDebug(ByVal logUser As String, ByVal message As String)

        ' The source name comes from the assembly that contains this code, not from the calling
        ' program, so every entry sent through this wrapper carries this library's name.
        Logger.AppLog.Debug(Assembly.GetExecutingAssembly().GetName().Name, logUser, message)

    End Sub

    ''' <summary>
    ''' エラーログを出力する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogError(ByVal message As String)

        ' Errors passed with an exception go through the same fixed user string as this overload.
        LogError("XXXXXXXXXXXXXXXX", message)

    End Sub
    ''' <summary>
    ''' エラーログを出力する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <param name="ex">例外</param>
    ''' <remarks></remarks>
    Public Shared Sub LogError(ByVal message As String, ByVal ex As Exception)

        ' The exception message and stack trace are joined into one entry, separated by the ／ and
        ' 【】 markers. ex must not be Nothing.
        LogError("XXXXXXXXXXXXXXXX", String.Format("{0}／【例外メッセージ】{1}【StackTrace】{2}", message, ex.Message, ex.StackTrace))

    End Sub
    ''' <summary>
    ''' エラーログを出力する
    ''' </summary>
    ''' <param name="logUser">ログユーザー</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogError(ByVal logUser As String, ByVal message As String)

        Logger.AppLog.Error(Assembly.GetExecutingAssembly().GetName().Name, logUser, message)

    End Sub

    ''' <summary>
    ''' インフォメーションログを出力する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogInfo(ByVal message As String)

        LogInfo("XXXXXXXXXXXXXXXX", message)

    End Sub
    ''' <summary>
    ''' インフォメーションログを出力する
    ''' </summary>
    ''' <param name="logUser">ログユーザー</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogInfo(ByVal logUser As String, ByVal message As String)

        Logger.AppLog.Info(Assembly.GetExecutingAssembly().GetName().Name, logUser, message)

    End Sub

    ''' <summary>
    ''' ワーニングログを出力する
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogWarn(ByVal message As String)

        LogWarn("XXXXXXXXXXXXXXXX", message)

    End Sub
    ''' <summary>
    ''' ワーニングログを出力する
    ''' </summary>
    ''' <param name="logUser">ログユーザー</param>
    ''' <param name="message">メッセージ</param>
    ''' <remarks></remarks>
    Public Shared Sub LogWarn(ByVal logUser As String, ByVal message As String)

        Logger.AppLog.Warn(Assembly.GetExecutingAssembly().GetName().Name, logUser, message)

    End Sub

End Class
