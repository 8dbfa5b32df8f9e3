' Switches appSettings values in the renvofen.config file beside this assembly between primary and
' secondary variants, and keeps the file's timestamps unchanged. Initialize records the target
' data center, captures the file's creation, write and access times, then loads the file into a
' shared XmlDocument. ExChange takes each key name listed in the application's own configuration
' and copies onto it the value of the same key with a Primary or Secondary suffix. Save writes the
' document back, drops it and restores the captured timestamps. All state is Shared, so calls must
' run Initialize, ExChange, Save, and another Initialize is needed after each Save.
Option Explicit On

Imports System.Reflection

''' <summary>
''' Every member is Shared, so one process holds a single loaded document, one target data center
''' and one set of captured timestamps for all callers.
''' </summary>
Public NotInheritable Class RenvofenConfigController

#Region "定数"
    ''' <summary>
    ''' renvofen.configファイル名
    ''' </summary>
    Private Const CS_RENVOFEN_CONFIG As String = "renvofen.config"
    ''' <summary>
    ''' ログ出力時利用するユーザー名（プログラム側からはログ出力時にユーザー名が設定されない。）
    ''' </summary>
    Private Const CS_LOG_USER As String = "XXXXXXXXXXXXXXXX"

    ''' <summary>
    ''' 鍵構造定数（configuration）
    ''' </summary>
    Private Const CS_CONF_NODE_CONFIGURATION As String = "configuration"
    ''' <summary>
    ''' 鍵構造定数（appSettings）
    ''' </summary>
    Private Const CS_CONF_NODE_APPSETTINGS As String = "appSettings"
    ''' <summary>
    ''' 鍵構造定数（add）
    ''' </summary>
    Private Const CS_CONF_KEY_ADD As String = "add"
    ''' <summary>
    ''' 鍵構造定数（key）
    ''' </summary>
    Private Const CS_CONF_ATTRIBUTES_KEY As String = "key"
    ''' <summary>
    ''' 鍵構造定数（value）
    ''' </summary>
    Private Const CS_CONF_ATTRIBUTES_VALUE As String = "value"
#End Region

#Region "読み込み済みコンフィグデータ"
    ''' <summary>
    ''' renvofen.configデータのXmlDocumentオブジェクト
    ''' </summary>
    Private Shared _xmlConfigData As System.Xml.XmlDocument = Nothing
#End Region

#Region "コンフィグファイルのタイムスタンプ情報"
    ''' <summary>
    ''' renvofen.configの作成日時
    ''' </summary>
    Private Shared _CreateTimeStamp As System.DateTime = System.DateTime.MinValue
    ''' <summary>
    ''' renvofen.configの更新日時
    ''' </summary>
    Private Shared _UpdateTimeStamp As System.DateTime = System.DateTime.MinValue
    ''' <summary>
    ''' renvofen.configのアクセス日時 
    ''' </summary>
    Private Shared _AccessTimeStamp As System.DateTime = System.DateTime.MinValue
#End Region

#Region "コンフィグ定義切替用属性"
    ''' <summary>
    ''' EXサイト定義切替オブジェクト
    ''' </summary>
    Private Shared _ExChangeType As SorryStatusCheck.DCType = SorryStatusCheck.DCType.NoType
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' コンフィグファイルのフルパス取得
    ''' </summary>
    Public Shared ReadOnly Property ConfigFileName As String
        Get
            ' Builds the path from the folder that holds the executing assembly, so
            ' renvofen.config is always looked for next to this module, not in the working
            ' directory.
            Return String.Format("{0}\{1}", _
                                 System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location), _
                                 CS_RENVOFEN_CONFIG)
        End Get
    End Property

    ''' <summary>
    ''' コンフィグデータXMLドキュメントへのアクセサ
    ''' </summary>
    Public Shared ReadOnly Property ConfigData As System.Xml.XmlDocument
        Get
            ' Nothing until Initialize loads the file, and Nothing again after Save; callers
            ' receive the shared document itself, so their edits are what Save writes.
            Return _xmlConfigData
        End Get
    End Property

    ''' <summary>
    ''' コンフィグファイルの作成日時取得
    ''' </summary>
    Public Shared ReadOnly Property CreateTimeStamp As System.DateTime
        Get
            ' Lazy load: while the field still holds MinValue, GetConfigTimeStamp refreshes all
            ' three timestamp fields at once, not just this one.
            If _CreateTimeStamp.Equals(DateTime.MinValue) Then
                GetConfigTimeStamp()
            End If

            Return _CreateTimeStamp
        End Get
    End Property
    ''' <summary>
    ''' コンフィグファイルの更新日時取得
    ''' </summary>
    Public Shared ReadOnly Property UpdateTimeStamp As System.DateTime
        Get
            If _UpdateTimeStamp.Equals(DateTime.MinValue) Then
                GetConfigTimeStamp()
            End If

            Return _UpdateTimeStamp
        End Get
    End Property
    ''' <summary>
    ''' コンフィグファイルの最終アクセス日時
    ''' </summary>
    Public Shared ReadOnly Property AccessTimeStamp As System.DateTime
        Get
            If _AccessTimeStamp.Equals(DateTime.MinValue) Then
                GetConfigTimeStamp()
            End If

            Return _AccessTimeStamp
        End Get
    End Property
    ''' <summary>
    ''' EXサイト定数切替オブジェクト
    ''' </summary>
    Public Shared Property ExChangeType As SorryStatusCheck.DCType
        Get
            ' ExChange reads this to choose the suffix; Initialize overwrites it on every call.
            Return _ExChangeType
        End Get
        Set(value As SorryStatusCheck.DCType)
            ' Setting this after Initialize changes the target of the next ExChange without
            ' reloading the file.
            _ExChangeType = value
        End Set
    End Property
#End Region

#Region "コンフィグ制御用メソッド"
    ''' <summary>
    ''' コンフィグファイル情報取得用のクラス情報初期化
    ''' </summary>
    Public Shared Function Initialize(ExChangeDcType As SorryStatusCheck.DCType) As Boolean
        ' Returns True only once renvofen.config has been loaded. This must run before ExChange and
        ' Save, which work on the loaded document.
        Dim ret As Boolean = False
        Try
            LogInfo("クラス情報初期化開始")

            '切り替え対象のデータセンタ設定値
            ExChangeType = ExChangeDcType

            'コンフィグファイルの各種タイムスタンプ情報取得
            GetConfigTimeStamp()
            ' These logged times are the ones Save later writes back, because they are captured
            ' here before ReadConfig opens the file and can no longer change until the next
            ' Initialize.
            LogDebug("********** 更新前のコンフィグファイル各種タイムスタンプ **********")
            LogDebug("コンフィグファイルの作成日時：" & CreateTimeStamp.ToString)
            LogDebug("コンフィグファイルの更新日時：" & UpdateTimeStamp.ToString)
            LogDebug("コンフィグファイルのアクセス日時：" & AccessTimeStamp.ToString)
            LogDebug("********** 更新前のコンフィグファイル各種タイムスタンプ **********")

            'コンフィグファイル読み込み
            If Not ReadConfig() Then
                'コンフィグファイルの読み込みに失敗した場合、メソッドから抜ける
                Exit Try
            End If

            ret = True
        Catch ex As Exception
            ret = False
            LogError("クラス情報初期化失敗", ex)
        Finally
            LogInfo("クラス情報初期化終了")
        End Try
        Return (ret)
    End Function

    ''' <summary>
    ''' コンフィグファイルの接続先定義情報(Oracle及びSQLServer)を現在の属性に合わせて切り替える
    ''' </summary>
    Public Shared Function ExChange() As Boolean
        Dim Ret As Boolean = False
        Dim ExChangeKeyList As ArrayList = Nothing
        Dim _ExChangeSuffix As String = String.Empty
        Try
            LogInfo("接続先定義群の切替開始")

            'コンフィグファイルが読み込まれているか？
            If _xmlConfigData Is Nothing Then
                ' Returns False here, whereas Save treats a missing document as success.
                LogInfo("コンフィグファイルが読み込まれていない為、キャンセルします。")
                Exit Try
            End If

            'XMLに定義されている接続切替情報リストを取得
            ExChangeKeyList = GetExChangeList()

            ' Nothing marks a failure in GetExChangeList; an empty list is not an error and lets
            ' the method return True without switching anything.
            If ExChangeKeyList Is Nothing Then
                'リスト取得エラーの場合は、Falseで処理を抜ける。
                Exit Try
            End If

            '設定されている属性を調査
            Select Case ExChangeType
                ' The suffix is appended to each listed key, so Primary turns a listed key "Conn"
                ' into the source key "ConnPrimary".
                Case SorryStatusCheck.DCType.Primary
                    _ExChangeSuffix = "Primary"
                Case SorryStatusCheck.DCType.Secondary
                    _ExChangeSuffix = "Secondary"
                ' NoType and any other value fall back to Primary.
                Case Else
                    _ExChangeSuffix = "Primary"
            End Select
            LogDebug(String.Format("接続先を {0} へ切り替えます。", _ExChangeSuffix))

            '各定義について切り替えを実施
            For Each vKeyName As String In ExChangeKeyList
                ' Stops at the first key that fails; keys already switched keep their new values
                ' in the loaded document, and they reach the file only if Save is called
                ' afterwards.
                If Not ExChangeKey(vKeyName, _ExChangeSuffix) Then
                    '切替エラーの場合は処理を中断、処理した中ではエラーです。
                    Exit Try
                End If
            Next

            'ここまでたどり着いていれば、正常
            LogInfo("接続先定義群の切替に成功しました。")
            Ret = True

        Catch ex As Exception
            Ret = False
            LogError("接続先定義群の切替に失敗しました。", ex)
        Finally
            LogInfo("接続先定義群の切替終了")
        End Try

        Return Ret
    End Function

    ''' <summary>
    ''' 操作したConfiグ情報を保存する。
    ''' </summary>
    Public Shared Function Save() As Boolean
        Dim ret As Boolean = False
        Try
            LogInfo("変更内容をコンフィグファイルへ反映開始")

            'コンフィグファイルが読み込まれているか？
            If _xmlConfigData Is Nothing Then
                LogInfo("コンフィグファイルが読み込まれていない為、キャンセルします。")
                ' A missing document counts as success here, so Save after a failed or skipped
                ' load does not report an error.
                ret = True
                Exit Try
            End If

            'XMLデータの保存
            _xmlConfigData.Save(ConfigFileName)
            LogInfo("変更内容をコンフィグファイルへ保存しました。引き続きファイルタイムスタンプを再設定します。")

            'XMLデータ解放
            _xmlConfigData = Nothing

            'コンフィグファイルへタイムスタンプ情報設定
            System.Windows.Forms.Application.DoEvents()
            ' Restores the times captured in Initialize, so the rewritten file shows its
            ' pre-change creation, write and access times.
            SetConfigTimeStamp()

            'ここまでこれれば成功
            LogInfo("変更内容の反映が全て成功しました。")
            ret = True

        Catch ex As Exception
            ret = False
            LogError("変更内容の反映に失敗しました。", ex)
        Finally
            LogInfo("変更内容をコンフィグファイルへ反映終了")
        End Try

        Return ret
    End Function
#End Region

#Region "コンフィグ制御用サブルーチン"
    ''' <summary>
    ''' キー名とそれに対応する内容を読み込む
    ''' </summary>
    ''' <param name="key">キー名</param>
    ''' <param name="value">内容を格納する変数</param>
    ''' <returns>結果入り値 True 正常終了 , False 異常終了</returns>
    Private Shared Function GetAppSettings(ByVal key As String, ByRef value As String) As Boolean

        Dim Ret As Boolean = False
        Try
            ' Reads from the application's own configuration through ConfigurationManager, not
            ' from renvofen.config; a missing key gives Nothing and is handled the same as an
            ' empty value.
            LogDebug(MethodBase.GetCurrentMethod.Name & "：開始")

            ' アプリケーション構成ファイルからキーに対応する内容を出力
            value = System.Configuration.ConfigurationManager.AppSettings(key)

            ' チェック
            If String.IsNullOrEmpty(value) Then

                ' Normalises Nothing to an empty string, so the ByRef caller always gets a string
                ' even when False is returned.
                value = String.Empty
                ' エラーログの出力
                LogError("アプリケーション構成ファイルからの取得失敗：" & key)
                Exit Try
            End If

            '成功
            Ret = True
        Catch ex As System.Exception
            ' 処理エラーの場合メッセージ出力
            LogError("アプリケーション構成ファイルから指定された値を取得時エラー：" & ex.Message)
            Ret = False
        Finally
            LogDebug(MethodBase.GetCurrentMethod.Name & "：終了")
        End Try

        ' 値を返却する
        Return Ret
    End Function

    ''' <summary>
    ''' 【Private】コンフィグファイルからタイムスタンプを取得する
    ''' </summary>
    Private Shared Sub GetConfigTimeStamp()
        ' The three fields are always refreshed together, which the lazy loads in the timestamp
        ' properties rely on.
        _CreateTimeStamp = System.IO.File.GetCreationTime(ConfigFileName)
        _UpdateTimeStamp = System.IO.File.GetLastWriteTime(ConfigFileName)
        _AccessTimeStamp = System.IO.File.GetLastAccessTime(ConfigFileName)
    End Sub

    ''' <summary>
    ''' 【Private】コンフィグファイルへタイムスタンプを設定する
    ''' </summary>
    Private Shared Sub SetConfigTimeStamp()
        LogInfo("コンフィグファイルの各種タイムスタンプ設定開始")
        ' Writes back the values captured before the file was loaded. Any later GetConfigTimeStamp
        ' call would replace them.
        System.IO.File.SetCreationTime(ConfigFileName, _CreateTimeStamp)
        System.IO.File.SetLastWriteTime(ConfigFileName, _UpdateTimeStamp)
        System.IO.File.SetLastAccessTime(ConfigFileName, _AccessTimeStamp)
        LogDebug("********** 更新後のコンフィグファイル各種タイムスタンプ **********")
        ' These properties return the cached fields and do not read the file again, because
        ' GetConfigTimeStamp already set every field during Initialize.
        LogDebug("コンフィグファイルの作成日時：" & CreateTimeStamp.ToString)
        LogDebug("コンフィグファイルの更新日時：" & UpdateTimeStamp.ToString)
        LogDebug("コンフィグファイルのアクセス日時：" & AccessTimeStamp.ToString)
        LogDebug("********** 更新後のコンフィグファイル各種タイムスタンプ **********")
        LogInfo("コンフィグファイルの各種タイムスタンプ設定終了")
    End Sub

    ''' <summary>
    ''' 【Private】コンフィグファイルの読み込み
    ''' </summary>
    Private Shared Function ReadConfig() As Boolean
        Dim ret As Boolean = False
        Try
            LogInfo("コンフィグファイルの読み込み開始")

            'コンフィグファイルが既に読み込まれていた場合、廃棄する
            If _xmlConfigData IsNot Nothing Then
                ' Reloading drops any changes made to the previous document that were not yet
                ' saved.
                LogInfo("コンフィグファイルが既に読み込まれていた為、破棄して再読み込みします。")
                _xmlConfigData = Nothing
            End If

            _xmlConfigData = New System.Xml.XmlDocument
            ' A missing file or malformed XML throws here and ends in the catch, so the method
            ' returns False.
            _xmlConfigData.Load(ConfigFileName)

            '正常終了
            ret = True
        Catch ex As Exception
            LogError(String.Format("コンフィグファイルの読み込みに失敗しました。【対象ファイル】{0}", ConfigFileName), ex)
            ret = False
        Finally
            LogInfo("コンフィグファイルの読み込み終了")
        End Try
        Return (ret)
    End Function

    ''' <summary>
    ''' 【Private】コンフィグファイル内で指定されている
    ''' 切り替え定義のArrayListの作成を行い、
    ''' ArrayListを返す。失敗の場合、Nullを返却する。
    ''' </summary>
    Private Shared Function GetExChangeList() As ArrayList
        Dim ret As ArrayList = Nothing
        Dim exChangeKeyName As String = String.Empty '切り替え対象のKey名が入る。
        Dim exChangeKeyCount As String = String.Empty '切り替え対象のKey数

        Try
            LogInfo("データセンター接続先切替対象定義リストの取得開始")

            'リスト実体の作成
            ret = New ArrayList
            ' The list is created before any read, so the catch below can always call Clear on it.
            ret.Clear()

            '対象数=キー設定数の取得
            If Not GetAppSettings("ExChangeKeyCount", exChangeKeyCount) Then
                ' Failing to read the count aborts through the catch, which returns Nothing rather
                ' than an empty list.
                Throw New Exception("アプリケーション構成ファイルからの接続先切替対象定義数取得失敗")
            End If

            'キー設定数分だけキー情報を取得し、リストへ追加する。
            For iKeyCnt As Integer = 1 To CInt(exChangeKeyCount)
                ' Looks up ExChangeKey1 up to ExChangeKeyN; with a count of 3 it reads
                ' ExChangeKey1, ExChangeKey2 and ExChangeKey3. The bound from CInt is fixed when
                ' the loop starts, so reusing exChangeKeyCount for each key name does not change
                ' the number of passes. A count of zero or less reads nothing, and a count CInt
                ' cannot convert throws into the catch.
                If Not GetAppSettings("ExChangeKey" & iKeyCnt, exChangeKeyCount) Then
                    Throw New Exception("アプリケーション構成ファイルからの接続先切替対象定義リスト取得失敗")
                End If
                exChangeKeyName = exChangeKeyCount

                '値が設定されていれば、リストへ追加する。
                If Not String.IsNullOrEmpty(exChangeKeyName) Then
                    ret.Add(exChangeKeyName)
                End If
            Next
            LogInfo(String.Format("データセンター接続先切替対象定義リストの取得に成功しました。／リスト数：{0}", ret.Count))

            '正常終了
        Catch ex As Exception
            ' Callers tell failure from an empty list by this Nothing, so a partly built list is
            ' never returned.
            ret.Clear()
            ret = Nothing
            LogError("データセンター接続先切替対象定義リストの取得に失敗しました。", ex)
        Finally
            LogInfo("データセンター接続先切替対象定義リストの取得終了")
        End Try

        Return (ret)
    End Function

    ''' <summary>
    ''' 【Private】引数により切り替えた定義を設定する
    ''' </summary>
    ''' <param name="strKeyName">対象キー</param>
    ''' <param name="strKeySuffix">設定内容接尾子</param>
    ''' <returns>True：成功；False：失敗</returns>
    Private Shared Function ExChangeKey(ByVal strKeyName As String, _
                                        ByVal strKeySuffix As String) As Boolean
        Dim ret As Boolean = False
        Dim _ExChangeValue As String = String.Empty

        Try
            LogInfo(String.Format("{0} 設定の切替開始", strKeyName))

            '第2引数に応じた雛形の真の内容を取得

            For Each vNode As Xml.XmlNode In _xmlConfigData.Item(CS_CONF_NODE_CONFIGURATION) _
                                                           .Item(CS_CONF_NODE_APPSETTINGS)
                ' Only add elements are examined, so comments and other child nodes under
                ' appSettings are skipped.
                If vNode.Name.Equals(CS_CONF_KEY_ADD) Then
                    ' The source key is the target name plus the suffix, for example "Conn" with
                    ' "Secondary" gives "ConnSecondary"; an add element without a key attribute
                    ' makes GetNamedItem return Nothing and ends in the catch with False.
                    If vNode.Attributes.GetNamedItem(CS_CONF_ATTRIBUTES_KEY).Value.Equals(strKeyName & strKeySuffix) Then
                        _ExChangeValue = vNode.Attributes.GetNamedItem(CS_CONF_ATTRIBUTES_VALUE).Value
                        Exit For
                    End If
                End If
            Next

            ' A source value that is not found and one that is found but empty are treated alike,
            ' and both fail the switch.
            If _ExChangeValue.Equals(String.Empty) Then
                Throw New Exception("切替定義値の取得に失敗しました。")
            End If

            '第1引数のノードを見つけて、第2引数に応じた真の内容に切り替える
            For Each vNode As Xml.XmlNode In _xmlConfigData.Item(CS_CONF_NODE_CONFIGURATION) _
                                                            .Item(CS_CONF_NODE_APPSETTINGS)
                If vNode.Name.Equals(CS_CONF_KEY_ADD) Then
                    ' Only the first add element whose key matches is updated; if none matches,
                    ' the method returns False without throwing.
                    If vNode.Attributes.GetNamedItem(CS_CONF_ATTRIBUTES_KEY).Value.Equals(strKeyName) Then
                        vNode.Attributes.GetNamedItem(CS_CONF_ATTRIBUTES_VALUE).Value = _ExChangeValue
                        LogInfo(String.Format("{0} 設定の切替に成功しました。", strKeyName))
                        ret = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ret = False
            LogError(String.Format("{0} 設定の切替に失敗しました。", strKeyName), ex)
        End Try

        Return (ret)
    End Function
#End Region

#Region "ログ"
#Region "パフォーマンス計測用(Debug用)"
    'パフォーマンス計測開始
    Private Shared Sub DebugLogPFS(ByRef sw As Object, _
                                   ByVal className As Object, _
                                   ByVal funcName As Object, _
                                   ByVal msg As Object)
        ' Stores a newly started Stopwatch in the caller's variable; the name and message
        ' arguments are not used.
        sw = System.Diagnostics.Stopwatch.StartNew()
    End Sub
    Private Shared Sub DebugLogPFS(ByRef sw As Object, _
                                   ByVal msg As Object)
        ' The short overloads pass empty class and function names to the full form.
        DebugLogPFS(sw, String.Empty, String.Empty, msg)
    End Sub

    '停止
    Private Shared Sub DebugLogPFE(ByRef sw As Object, _
                                   ByVal className As Object, _
                                   ByVal funcName As Object, _
                                   ByVal msg As Object)
        ' sw must already hold a Stopwatch set by DebugLogPFS or DebugLogPFG, or t.Stop fails.
        Dim t As System.Diagnostics.Stopwatch = sw
        t.Stop()
        Dim elapsedTime As TimeSpan = t.Elapsed
    End Sub
    Private Shared Sub DebugLogPFE(ByRef sw As Object, _
                                   ByVal msg As Object)
        DebugLogPFE(sw, String.Empty, String.Empty, msg)
    End Sub

    '経過時間を計測ログ出力
    Private Shared Sub DebugLogPFP(ByVal className As Object, _
                                   ByVal funcName As Object, _
                                   ByVal msg As Object)
    End Sub
    Private Shared Sub DebugLogPFP(ByVal msg As Object)
        DebugLogPFP(String.Empty, String.Empty, msg)
    End Sub

    '再スタート
    Private Shared Sub DebugLogPFG(ByRef sw As Object, _
                                   ByVal className As Object, _
                                   ByVal funcName As Object, _
                                   ByVal msg As Object)

        '初回用
        If sw Is Nothing Then
            ' The first call creates and starts the Stopwatch in the caller's variable.
            sw = System.Diagnostics.Stopwatch.StartNew()
        Else                               '２回目以降の計測再開用
            ' Later calls clear the elapsed time and start counting again from zero on the same
            ' instance.
            Dim t As System.Diagnostics.Stopwatch = sw
            t.Reset()
            t.Start()
        End If

    End Sub
    Private Shared Sub DebugLogPFG(ByRef sw As Object, _
                                   ByVal msg As Object)
        DebugLogPFG(sw, String.Empty, String.Empty, msg)
    End Sub

    'パフォーマンス計測終了(後処理で呼ばれる)
    Private Shared Sub DebugLogPFF(ByRef sw As Object, _
                                   ByVal className As Object, _
                                   ByVal funcName As Object, _
                                   ByVal msg As Object)
        ' Like DebugLogPFE, this needs sw to hold a Stopwatch created by DebugLogPFS or
        ' DebugLogPFG.
        Dim t As System.Diagnostics.Stopwatch = sw
        t.Stop()
        Dim elapsedTime As TimeSpan = t.Elapsed
    End Sub

    Private Shared Sub DebugLogPFF(ByRef sw As Object, _
                                   ByVal msg As Object)
        DebugLogPFF(sw, String.Empty, String.Empty, msg)

    End Sub
#End Region

#Region "LOG(Debug)"
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogDebug(ByVal message As String)
        ' Every message from this class is logged under the fixed CS_LOG_USER name.
        LogDebug(CS_LOG_USER, message)
    End Sub
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="logUser">処理実行ユーザー</param>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogDebug(ByVal logUser As String, ByVal message As String)
        ' The source passed to Logger.AppLog is the executing assembly's short name, so every
        ' entry from this class carries the same module name; the message is then also passed to
        ' DebugLogPFP.
        Logger.AppLog.Debug(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, logUser, message)
        DebugLogPFP(message)
    End Sub
#End Region

#Region "LOG(Error)"
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogError(ByVal message As String)
        LogError(CS_LOG_USER, message)
    End Sub
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    ''' <param name="ex">例外オブジェクト</param>
    Private Shared Sub LogError(ByVal message As String, ByVal ex As Exception)
        ' Combines the message, the exception message and the stack trace into one string, because
        ' the Logger.AppLog call below takes only text.
        LogError(CS_LOG_USER, String.Format("{0}／【例外メッセージ】{1}【StackTrace】{2}", message, ex.Message, ex.StackTrace))
    End Sub
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="logUser">処理実行ユーザー</param>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogError(ByVal logUser As String, ByVal message As String)
        ' Error entries use the same source and user pattern as the other levels.
        Logger.AppLog.Error(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, logUser, message)
    End Sub
#End Region

#Region "LOG(Info)"
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogInfo(ByVal message As String)
        LogInfo(CS_LOG_USER, message)
    End Sub
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="logUser">処理実行ユーザー</param>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogInfo(ByVal logUser As String, ByVal message As String)
        ' Info entries, used for the start and end markers of each public step, go through the
        ' same source and user pattern.
        Logger.AppLog.Info(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, logUser, message)
    End Sub
#End Region

#Region "LOG(Warn)"
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogWarn(ByVal message As String)
        LogWarn(CS_LOG_USER, message)
    End Sub
    ''' <summary>
    ''' ログ出力を行う
    ''' </summary>
    ''' <param name="logUser">処理実行ユーザー</param>
    ''' <param name="message">メッセージ</param>
    Private Shared Sub LogWarn(ByVal logUser As String, ByVal message As String)
        ' Warning entries follow the same pattern as the other levels.
        Logger.AppLog.Warn(System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, logUser, message)
    End Sub
#End Region

#End Region

End Class
