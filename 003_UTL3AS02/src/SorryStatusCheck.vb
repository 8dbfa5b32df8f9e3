' Decides which of two data centres, Primary or Secondary, the application connects to by probing
' each centre's life-check URL. IsSorryStatus first has GetLastTimeDc read the previous connection
' target through ConfigReader. It then probes that centre with retries and falls back to the other
' centre only when the first does not answer as open. Each probe, CheckSorryStatusDc, classifies
' the response as a sorry page, a closed status, open, or a failure to retry. Results live in
' shared state: LastTimeDcType is refreshed on every check, and ThisTimeDcType only when a centre
' answers as open. IsNeedDcTypeChange compares the two.
Imports Microsoft.VisualBasic

Imports System.IO
Imports System.Xml
Imports System.Net


''' <summary>
''' 障害状況チェック関連クラス
''' </summary>
''' <remarks></remarks>
Public Class SorryStatusCheck
    Inherits ApplicationCheckBase

    ''' <summary>
    ''' データセンタータイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DCType
        ''' <summary>
        ''' NoType is the initial value and also the result when the previous domain matches neither
        ''' configured domain. In that case probing runs Primary first.
        ''' </summary>
        NoType = 0
        Primary
        Secondary
    End Enum

    ''' <summary>
    ''' Sorry Status
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum SRStat As Integer
        ''' <summary>
        ''' Successed is 0, the default of a new SRStat array, which is why IsSorryStatus records a
        ''' real success as Opend. Sorry, Closed and Successed end the caller's retries, while
        ''' Timeout and Failed lead to another attempt.
        ''' </summary>
        Successed = 0
        Sorry
        Timeout
        Opend
        Closed
        Failed
    End Enum

#Region "変数宣言"

    ' データセンター名
    Public Const DC_PRIMARY As String = "Primary"
    ''' <summary>
    ''' These strings also form the suffix of the per-centre config keys, for example domainPrimary
    ''' and lifeCheckUrlSecondary.
    ''' </summary>
    Public Const DC_SECONDARY As String = "Secondary"

    ''' <summary>
    ''' Sent on every probe as a NetworkCredential, together with the domain configured for that
    ''' centre.
    ''' </summary>
    Private Const WS_USERNAME As String = "YOUR_WS_USERNAME"
    Private Const WS_PASSWORD As String = "YOUR_WS_PASSWORD"

    ''' <summary>
    ''' Shared across calls. GetLastTimeDc writes the first on every check, and IsSorryStatus writes
    ''' the second only when a centre is open, so otherwise the second keeps its earlier value.
    ''' </summary>
    Private Shared _LastTimeDcType As DCType = DCType.NoType
    Private Shared _ThisTimeDcType As DCType = DCType.NoType

#End Region

#Region "プロパティ"

    Public Shared Property LastTimeDcType() As DCType
        Get
            Return _LastTimeDcType
        End Get
        Set(ByVal value As DCType)
            _LastTimeDcType = value
        End Set
    End Property


    Public Shared Property ThisTimeDcType() As DCType
        Get
            Return _ThisTimeDcType
        End Get
        Set(ByVal value As DCType)
            _ThisTimeDcType = value
        End Set
    End Property

    ''' <summary>
    ''' True whenever the two values differ, for example Primary last time and Secondary this time.
    ''' </summary>
    Public Shared ReadOnly Property IsNeedDcTypeChange() As Boolean
        Get
            Return Not ThisTimeDcType.Equals(LastTimeDcType)
        End Get
    End Property

#End Region


#Region "サブプロシージャー"

    ''' <summary>
    ''' 前回起動時の接続先が Primary か　Secondary か確認する
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared Sub GetLastTimeDc()

        Dim lastTimeDc As String = String.Empty
        Dim primaryDc As String = String.Empty
        Dim secondaryDc As String = String.Empty
        'アプリケーション設定ファイルからのドメインリストの取得

        '前回の接続先をnmc.configから取得する
        lastTimeDc = ConfigReader.getConfigStr("defaultDomain")

        ' All three settings are mandatory. An empty value throws out of this method into
        ' IsSorryStatus's Catch, which reports an error.
        If String.IsNullOrEmpty(lastTimeDc) Then
            Throw New Exception("renvofen.config からの 前回接続先 defaultDomain 取得失敗")
        End If

        MyLoggerWrapper.LogDebug(String.Format("前回接続先ドメイン：{0}", lastTimeDc))
        MyLoggerWrapper.LogInfo(String.Format("前回起動時の接続先は「{0}」です。", lastTimeDc))

        'renvofen.configからPrimary情報を取得する
        primaryDc = ConfigReader.getConfigStr("defaultDomainPrimary")

        If String.IsNullOrEmpty(primaryDc) Then
            Throw New Exception("renvofen.config からの Primary defaultDomain 取得失敗")
        End If

        MyLoggerWrapper.LogDebug(String.Format("Primaryドメイン：{0}", primaryDc))

        'renvofen.configからSecondary情報を取得する
        secondaryDc = ConfigReader.getConfigStr("defaultDomainSecondary")

        If String.IsNullOrEmpty(secondaryDc) Then
            Throw New Exception("renvofen.config からの Secondary defaultDomain 取得失敗")
        End If

        MyLoggerWrapper.LogDebug(String.Format("Secondaryドメイン：{0}", secondaryDc))

        '前回接続先がどちらかを判定する
        If lastTimeDc.Equals(primaryDc) Then

            ' This is an exact, case-sensitive string match. Primary is tested first, so if both
            ' domains were configured alike the result would be Primary.
            LastTimeDcType = DCType.Primary
            MyLoggerWrapper.LogInfo("前回起動時の接続先は「Primaryデータセンター」です。")


        ElseIf lastTimeDc.Equals(secondaryDc) Then

            LastTimeDcType = DCType.Secondary
            MyLoggerWrapper.LogInfo("前回起動時の接続先は「Secondaryデータセンター」です。")


        Else

            ' An unrecognised previous domain is not an error; it only makes the probe order start
            ' with Primary.
            LastTimeDcType = DCType.NoType
            MyLoggerWrapper.LogInfo("前回起動時の接続先が判定できませんでした。")


        End If

    End Sub

    ''' <summary>
    ''' Sorry状態確認
    ''' </summary>
    ''' <param name="sorryCheckKeyword">Sorry用キーワード</param>
    ''' <returns>SRStat Enum</returns>
    ''' <remarks></remarks>
    Private Shared Function CheckSorryStatusDc(ByVal sorryCheckKeyword As String, _
                                             ByVal sorryTimeout As Integer, _
                                             ByVal lifeCheckKeyword As String, _
                                             ByVal keywordSuffix As String) As SRStat

        ' Stays Successed unless a keyword matches or an exception is mapped in the Catch blocks
        ' below.
        Dim ret As SRStat = SRStat.Successed

        Dim receiveText As String = String.Empty
        Dim lifeCheckUrl As String = String.Empty
        Dim configedDomain As String = String.Empty
        Dim wsUserName As String = String.Empty
        Dim wsPassword As String = String.Empty

        Try

            '開始ログを出力
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            ' keywordSuffix selects the centre's keys. A missing domain or URL throws and the
            ' probe ends as Failed.
            configedDomain = ConfigReader.getConfigStr(String.Format("domain{0}", keywordSuffix))

            If String.IsNullOrEmpty(configedDomain) Then
                Throw New Exception(String.Format("renvofen.config からの Sorry チェック用 domain{0} 取得失敗", keywordSuffix))
            End If


            MyLoggerWrapper.LogDebug(String.Format("Sorry チェック用ドメイン（{0}）：{1}", keywordSuffix, configedDomain))


            'Top画面のURL設定
            lifeCheckUrl = ConfigReader.getConfigStr(String.Format("lifeCheckUrl{0}", keywordSuffix))

            If String.IsNullOrEmpty(lifeCheckUrl) Then
                Throw New Exception(String.Format("renvofen.config からの 稼動状況チェック用URL（{0}） 取得失敗", keywordSuffix))
            End If

            MyLoggerWrapper.LogDebug(String.Format("稼動状況チェック用 URL（{0}）：{1}", keywordSuffix, lifeCheckUrl))


            'ユーザーID、パスワード設定
            wsUserName = WS_USERNAME
            wsPassword = WS_PASSWORD

            '許可を行う情報の設定
            Dim req As WebRequest = WebRequest.Create(lifeCheckUrl)
            ' The timeout is in milliseconds and comes from the SorryTimeout setting.
            req.Timeout = sorryTimeout
            req.Credentials = New NetworkCredential(wsUserName, wsPassword, configedDomain)

            ' ServicePointManager is process-wide, so this affects every later web request in the
            ' process, not only this probe.
            ServicePointManager.Expect100Continue = False

            ' レスポンスを受取る
            Dim resp As WebResponse = req.GetResponse()

            ' レスポンスデータを取り出す
            Dim rstream As Stream = resp.GetResponseStream()


            ' The whole response is read as UTF-8. A read failure is rewrapped and ends as Failed
            ' through the general Catch.
            Using sReader As StreamReader = New StreamReader(rstream, System.Text.Encoding.GetEncoding("UTF-8"))
                Try
                    receiveText = sReader.ReadToEnd()
                Catch ex As Exception
                    Throw New Exception("ロードバランサからのデータ取得失敗：" & ex.Message)
                Finally
                    sReader.Close()
                End Try
            End Using

            '受信データをキーワードと比較し、一致していた場合 Sorry とする
            If receiveText <> String.Empty AndAlso receiveText.ToUpper = sorryCheckKeyword.ToUpper Then

                '前回キーワードを返す
                ret = SRStat.Sorry

                'ログ出力
                MyLoggerWrapper.LogInfo(String.Format("ロードバランサより文字列「 {0}」 を受け取りました。接続不可と判断します。", receiveText))

                ''処理終了
                Return ret

            End If

            ' The raw body must equal the sorry keyword exactly, apart from case and with no
            ' trimming. Anything else, including an empty body, is taken as a live server and
            ' parsed below.
            MyLoggerWrapper.LogInfo("Webサーバーは稼動中と判断します。")


            'XMLオブジェクトにする
            Dim xmlDoc As XmlDocument
            Try
                xmlDoc = New XmlDocument()

                ' The body is upper-cased before parsing so the BODY lookup matches the tag in any
                ' case. A body that is not well-formed XML throws here, and the probe ends as
                ' Failed.
                xmlDoc.LoadXml(receiveText.ToUpper)

                ' Takes the text of the first BODY element, and an empty BODY falls back to the
                ' whole document's text. With no BODY at all, Item(0) is Nothing and the access
                ' throws, which also gives Failed.
                receiveText = xmlDoc.GetElementsByTagName("BODY").Item(0).InnerText

                If String.IsNullOrEmpty(receiveText) Then
                    receiveText = xmlDoc.InnerText

                End If

                '改行コードがあった場合削除
                receiveText = receiveText.Replace(vbCrLf, String.Empty)

                '前後のゴミを飛ばす（指示にて設定）
                receiveText = receiveText.Trim()

            Catch ex As Exception
                Throw New Exception("稼動状況データ取得失敗：" & ex.Message)
            Finally
                xmlDoc = Nothing
            End Try

            '受信データをキーワードと比較し、一致していた場合Sorry扱いとする
            If receiveText <> String.Empty AndAlso receiveText.ToUpper = lifeCheckKeyword.ToUpper Then

                '前回キーワードを返す
                ret = SRStat.Closed
                ' The cleaned text must equal the life-check keyword, ignoring case. For example,
                ' <html><body> maint </body></html> with keyword Maint gives MAINT on both sides
                ' and the result Closed.
                MyLoggerWrapper.LogInfo(String.Format("稼動状況文字列「 {0} 」を受け取りました。接続不可と判断します。", receiveText))
                ''処理終了
                Return ret

            End If

            ' Any other text, including an empty one, counts as an open centre.
            MyLoggerWrapper.LogInfo(String.Format("稼動状況文字列「 {0} 」 を受け取りました。接続可能と判断します。", receiveText))

            'Connect出来た場合
            ret = SRStat.Successed

        Catch ex As WebException
            ' A protocol error with status OK leaves ret as Successed and skips the error log
            ' below. Other HTTP statuses become Timeout and so are retried. A certificate failure
            ' or no connection at all becomes Failed, which is also retried.
            If ex.Status = WebExceptionStatus.ProtocolError Then
                ' A ProtocolError carries the HTTP response, and its status code picks the branch.
                Dim rsp As HttpWebResponse = DirectCast(ex.Response, HttpWebResponse)
                Select Case rsp.StatusCode
                    Case HttpStatusCode.OK
                        MyLoggerWrapper.LogInfo(String.Format("HTTP ステータスコード：{0}／OK", HttpStatusCode.OK))
                        Exit Try
                    Case Else
                        MyLoggerWrapper.LogError(String.Format("HTTP ステータスコード：{0}／{1}", rsp.StatusCode, rsp.StatusDescription))
                        ret = SRStat.Timeout
                End Select
            ElseIf ex.Status = WebExceptionStatus.TrustFailure Then
                MyLoggerWrapper.LogError("証明書チェック時エラー：" & ex.Message)
                ret = SRStat.Failed
            ElseIf ex.Status = WebExceptionStatus.Timeout Then
                MyLoggerWrapper.LogError("Webサーバーへの要求確認時にタイムアウト")
                ' A request that runs past sorryTimeout is also mapped to Timeout, so the caller
                ' tries again.
                ret = SRStat.Timeout
            Else
                ret = SRStat.Failed
            End If

            MyLoggerWrapper.LogError("Sorry チェック時エラー：" & ex.Message)


        Catch ex As Exception
            ' Missing config, read errors and XML failures arrive here and end as Failed, which
            ' the caller retries.
            MyLoggerWrapper.LogError("Sorry チェック時エラー：" & ex.Message)
            ret = SRStat.Failed

        Finally
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        Return ret

    End Function

#End Region

#Region "ファンクション"

    ''' <summary>
    ''' ロードバランサーに対する Sorry チェック
    ''' </summary>
    ''' <returns>True OK False NG </returns>
    ''' <remarks></remarks>
    Public Shared Function IsSorryStatus(ByRef isSorry As Boolean) As Boolean

        'エラーフラグ
        Dim IsError As Boolean = True
        ' Returns True on error, since IsError starts True, and reports the verdict through
        ' isSorry. isSorry is written only when the check finishes without error; otherwise it
        ' keeps the caller's value.
        Dim configedSorryCheckKeyword As String = String.Empty
        Dim configedSorryTimeout As String = String.Empty
        Dim configedLifeCheckKeyword As String = String.Empty

        'Stringでなんか捉える
        Dim strTempDefaultDomainPrimary As String = String.Empty
        Dim strTempDefaultDomainSecondary As String = String.Empty

        'Sorry チェック時タイムアウト設定値
        Dim sorryTimeout As Integer = 10000

        'Sorry チェック時リトライ回数
        Dim sorryRetryCnt As Integer = 3

        Dim prmStat As SRStat = SRStat.Closed
        Dim secStat As SRStat = SRStat.Closed
        ' stat(0) holds the result for the centre probed first and stat(1) for the other. Both
        ' start as Successed (0), so a slot that was never probed can never read as Opend.
        Dim stat As SRStat() = New SRStat(1) {}

        Dim tempNextDomains As String() = New String(1) {}

        Try
            '開始ログを出力
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：開始")

            '前回起動時の接続先データセンターの決定
            GetLastTimeDc()

            'アプリケーション設定ファイルからの Sorry 状態を確認するためのキーワードの取得
            If GetAppSettings("SorryCheckKeyword", configedSorryCheckKeyword) = False Then
                Throw New Exception("app.config からの Sorry チェック用 SorryCheckKeyword 取得失敗")
            End If

            MyLoggerWrapper.LogDebug("Sorry チェック用キーワード：" & configedSorryCheckKeyword)

            'アプリケーション設定ファイルからの Sorry チェック時タイムアウト設定値の取得
            If GetAppSettings("SorryTimeout", configedSorryTimeout) = False Then
                Throw New Exception("app.config からの Sorry チェック時タイムアウト設定値（ミリ秒指定） SorryTimeout 取得失敗")
            End If

            ' Convert.ToInt32 throws on a non-numeric value, which ends the whole check as an
            ' error. The literal defaults above apply only until these conversions run.
            sorryTimeout = Convert.ToInt32(configedSorryTimeout)

            MyLoggerWrapper.LogDebug("Sorry チェック時タイムアウト設定値（ミリ秒指定）：" & sorryTimeout)

            'アプリケーション設定ファイルからの Sorry チェック時リトライ回数の取得
            If GetAppSettings("SorryRetryCnt", configedSorryTimeout) = False Then
                ' The retry count is read into the timeout string variable, which is reused once
                ' the timeout has been converted.
                Throw New Exception("app.config からの Sorry チェック時リトライ回数 SorryRetryCnt 取得失敗")
            End If

            sorryRetryCnt = Convert.ToInt32(configedSorryTimeout)

            MyLoggerWrapper.LogDebug("Sorry チェック時リトライ回数：" & sorryRetryCnt)

            'アプリケーション設定ファイルからの Status 確認用のキーワードを取得
            If GetAppSettings("LifeCheckKeyword", configedLifeCheckKeyword) = False Then
                Throw New Exception("app.config からの Status 確認用 LifeCheckKeyword 取得失敗")
            End If

            MyLoggerWrapper.LogDebug("Status 確認用キーワード：" & configedLifeCheckKeyword)

            ' The centre used last time is probed first. With NoType, Primary goes first.
            Select Case LastTimeDcType
                Case DCType.Primary
                    tempNextDomains(0) = DC_PRIMARY
                    tempNextDomains(1) = DC_SECONDARY
                Case DCType.Secondary
                    tempNextDomains(0) = DC_SECONDARY
                    tempNextDomains(1) = DC_PRIMARY
                Case DCType.NoType
                    tempNextDomains(0) = DC_PRIMARY
                    tempNextDomains(1) = DC_SECONDARY
            End Select

            MyLoggerWrapper.LogInfo(String.Format("Sorry チェックは「{0} → {1}」の順番で行います。", tempNextDomains(0), tempNextDomains(1)))

            MyLoggerWrapper.LogInfo("前回接続先データセンターに対する Sorry チェックを開始します。")

            ' Runs up to sorryRetryCnt probes. Sorry or Closed stops at once, and success is
            ' recorded as Opend and stops. Timeout and Failed try again, so three timeouts in a
            ' row leave stat(0) as Timeout.
            For idx As Integer = 0 To sorryRetryCnt - 1
                MyLoggerWrapper.LogInfo(String.Format("{0} 回目のチェックを行います。", idx + 1))
                stat(0) = CheckSorryStatusDc(configedSorryCheckKeyword, _
                                             sorryTimeout, _
                                             configedLifeCheckKeyword, _
                                             tempNextDomains(0))
                Select Case stat(0)
                    Case SRStat.Sorry, SRStat.Closed
                        Exit For
                    Case SRStat.Successed
                        stat(0) = SRStat.Opend
                        Exit For
                End Select
            Next

            MyLoggerWrapper.LogInfo("前回接続先データセンターに対する Sorry チェックを行いました。")

            ' The standby centre is probed only when the first did not open, so at most one slot
            ' can end as Opend.
            If stat(0) = SRStat.Opend Then
                MyLoggerWrapper.LogInfo("前回接続先データセンターが接続可能である為、待機系データセンターに対するSorryチェックは行いません。")
            Else
                MyLoggerWrapper.LogInfo("待機系データセンターに対する Sorry チェックを開始します。")

                For idx As Integer = 0 To sorryRetryCnt - 1
                    MyLoggerWrapper.LogInfo(String.Format("{0} 回目のチェックを行います。", idx + 1))
                    stat(1) = CheckSorryStatusDc(configedSorryCheckKeyword, _
                                                 sorryTimeout, _
                                                 configedLifeCheckKeyword, _
                                                 tempNextDomains(1))
                    Select Case stat(1)
                        Case SRStat.Sorry, SRStat.Closed
                            Exit For
                        Case SRStat.Successed
                            stat(1) = SRStat.Opend
                            Exit For
                    End Select
                Next
                MyLoggerWrapper.LogInfo("待機系データセンターに対する Sorry チェックを行いました。")

            End If

            ' Maps the slots back to centres: when Secondary was probed first, stat(0) belongs to
            ' Secondary.
            If tempNextDomains(0).Equals(DC_PRIMARY) Then
                prmStat = stat(0)
                secStat = stat(1)
            Else
                prmStat = stat(1)
                secStat = stat(0)
            End If

            '今回どちらに接続するかを決める
            If prmStat = SRStat.Opend OrElse secStat = SRStat.Opend Then
                'エラーではない
                IsError = False
                'Sorryではない
                isSorry = False

                ' ThisTimeDcType is written only here, from the centre that answered as open.
                If prmStat = SRStat.Opend Then
                    ThisTimeDcType = DCType.Primary
                    MyLoggerWrapper.LogInfo("Primaryデータセンターを今回の接続先とします。")
                Else
                    ThisTimeDcType = DCType.Secondary
                    MyLoggerWrapper.LogInfo("Secondaryデータセンターを今回の接続先とします。")
                End If

            ElseIf prmStat = SRStat.Failed OrElse secStat = SRStat.Failed Then
                'エラー
                IsError = True

            Else
                'エラーではない
                IsError = False
                'Sorry・Closed
                isSorry = True

            End If

        Catch ex As Exception
            ' エラーログ
            IsError = True
            ' Failures from GetLastTimeDc and unreadable settings land here, leaving
            ' ThisTimeDcType and isSorry as they were.
            MyLoggerWrapper.LogError("Sorry チェック時エラー：" & ex.Message)

        Finally
            '終了ログ
            MyLoggerWrapper.LogDebug(Reflection.MethodBase.GetCurrentMethod().Name & "：終了")
        End Try

        ' Example: Primary Sorry and Secondary Timeout after all retries is neither open nor
        ' failed, so isSorry becomes True and False is returned. Primary Timeout with Secondary
        ' Failed returns True as an error.
        Return IsError

    End Function

#End Region

End Class
