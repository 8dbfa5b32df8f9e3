''' <summary>
''' Application log entries are written as "screenId userId msg", separated by single spaces. The PF
''' methods write at Debug level and do nothing when Debug is off. LogPFS and LogPFG store a
''' Stopwatch in sw, and LogPFE and LogPFF read that same variable, so pass the same sw to each
''' matching pair.
''' </summary>
Public Interface IAppLog
    Inherits ICR4SLog

    '--------------------------------------------------------------------------------------
    '   業務アプリログを「画面ID ユーザID メッセージ」の書式で出力する
    '   画面ID、ユーザIDは呼び出し側で取得済みであり、それらを引数に取る
    '   時刻は標準のlog4net機能によって付与される
    '   ログレベルは Debug/Info/Warn/Error/Fatal メソッドのいずれかを呼び出すことにより決定される
    '--------------------------------------------------------------------------------------
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    ''' <summary>
    ''' The overloads with ex hand the exception to log4net separately from the formatted text.
    ''' </summary>
    Sub Debug(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Info(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Warn(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub [Error](ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)

    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object)
    Sub Fatal(ByVal screenId As Object, ByVal userId As Object, ByVal msg As Object, ByVal ex As Exception)


    '--------------------------------------------------------------------------------------
    ' ログの書式きまり
    ' <PF-S>開始
    ' <PF-E>終了
    ' <PF-P>処理進捗状況
    ' <PF-G>条件分岐するところ
    '　<PF-F>条件によって実現
    ' <PF-E>、<PF-F>は後ろに経過時間を表示する
    '--------------------------------------------------------------------------------------
    ' ''' <summary>
    ' ''' 関数開始時(引数, 戻り値あり・なし共通)
    ' ''' </summary>
    ' ''' <param name="className">ログの書式でClass名</param>
    ' ''' <param name="funcName">関数名称</param>
    ' ''' <param name="msg">メッセージ</param>
    ' ''' <remarks></remarks>
    Sub LogPFS(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    ' ''' <summary>
    ' ''' 関数最後の行
    ' ''' </summary>
    ' ''' <param name="className">ログの書式でClass名</param>
    ' ''' <param name="funcName">関数名称</param>
    ' ''' <param name="msg">メッセージ</param>
    ' ''' <remarks></remarks>
    Sub LogPFE(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    ' ''' <summary>
    ' ''' 処理中状態を出力する。
    ' ''' </summary>
    ' ''' <param name="className">ログの書式でClass名</param>
    ' ''' <param name="funcName">関数名称</param>
    ' ''' <param name="msg">メッセージ</param>
    ' ''' <remarks></remarks>
    Sub LogPFP(ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    ' ''' <summary>
    ' ''' 条件で進む状態に入る時
    ' ''' </summary>
    ' ''' <param name="className">ログの書式でClass名</param>
    ' ''' <param name="funcName">関数名称</param>
    ' ''' <param name="msg">メッセージ</param>
    ' ''' <remarks></remarks>
    Sub LogPFG(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)
    '    ''' <summary>
    '    ''' 条件によって実現する
    '    ''' </summary>
    '    ''' <param name="className">ログの書式でClass名</param>
    '    ''' <param name="funcName">関数名称</param>
    '    ''' <param name="msg">メッセージ</param>
    '    ''' <remarks></remarks>
    Sub LogPFF(ByRef sw As Object, ByVal className As Object, ByVal funcName As Object, ByVal msg As Object)

End Interface
