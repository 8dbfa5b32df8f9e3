Imports System.Data
Imports System.Reflection
Imports System.Web.Services
Imports System.Web.Services.Protocols

Public Class SuperWebServiceConnector

    'ログインユーザ(サービスアカウント)
    Private Const WS_LOGIN_USER_NAME As String = "<SERVICE_ACCOUNT_USER>"
    'ログインパスワード(サービスアカウント)
    Private Const WS_LOGIN_USER_PASSWORD As String = "<SERVICE_ACCOUNT_PASSWORD>"

    'ログインユーザー
    Protected Shared wsLoginUserName As String = String.Empty
    'ログインユーザーパスワード
    Protected Shared wsLoginUserPassword As String = String.Empty
    'ログインドメイン
    Protected Shared wsLoginDomain As String = String.Empty

    ''' <summary>
    ''' Namespace prefix used by getWebService to build the proxy type name as prefix.Name.Name.
    ''' </summary>
    Protected Shared wsNameSpace As String = String.Empty

    ''' <summary>
    ''' Site address used when the caller's kaisha_siteaddress is empty.
    ''' </summary>
    Protected Shared rootSite As String = String.Empty

    ''' <summary>
    ''' URL template from the webServiceUrl setting; each call replaces %SiteRootUrl% and
    ''' %WebServiceName% in it.
    ''' </summary>
    Protected Shared preWsdlUrl As String = String.Empty

    ''' <summary>
    ''' Runs once, before the first use of any shared member, so every getWebService call sees the
    ''' same configured values.
    ''' </summary>
    Shared Sub New()

        '初期処理
        InitializeWebService()


    End Sub

    ''' <summary>
    ''' WebService Connector初期処理
    ''' </summary>
    Private Shared Sub InitializeWebService()

        ' The settings are read in order. If one read throws, the rest are skipped and keep their
        ' empty-string defaults, and the error is only logged, never rethrown.
        Try

            '資格情報
            wsLoginUserName = WS_LOGIN_USER_NAME
            wsLoginUserPassword = WS_LOGIN_USER_PASSWORD

            wsLoginDomain = ConfigReader.getConfigStr("domain").ToString

            wsNameSpace = "UTL3AR01"

            rootSite = ConfigReader.getConfigStr("defaultDomain").ToString

            preWsdlUrl = ConfigReader.getConfigStr("webServiceUrl").ToString

        Catch ex As Exception
            Logger.AppLog.Error("UTL2BW01" _
                                    , "SuperWebServiceConnector Sub New" _
                                    , ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Webサービスを取得する
    ''' </summary>
    ''' <param name="webServiceLastName">クラス名</param>
    Public Shared Function getWebService(ByVal webServiceLastName As String, active_kanriInfo As Hashtable)

        '戻り先
        Dim returnObj
        '接続先URL
        Dim wsUrl As String
        Dim errMsg As String
        '返却用データセット
        Dim resultDataSet As DataSet = Nothing
        'ステータス返還用データテーブル
        Dim statusTable As DataTable = Nothing
        '返却用オブジェクト
        Dim returnSessionInfoObj = Nothing

        Try
            'ステータス変換用データセット
            resultDataSet = New DataSet()
            'セッション情報取得用データテーブル
            statusTable = New DataTable

            statusTable.TableName = "SessionStatusTable"
            statusTable.Columns.Add(New DataColumn("StatusCode"))
            statusTable.Columns.Add(New DataColumn("ErrMsg"))

            '直リンク発行対象アプリの場合、ユーザセッション情報はチェックを行わない
            If Array.IndexOf(ConfigReader.getConfigStr("ssoPassAppId").Split(","c), active_kanriInfo.Item("active_appId").ToString) = -1 Then

                'ユーザセッション情報存在チェック
                If String.IsNullOrEmpty(active_kanriInfo.Item("user_kanriUserId").ToString) Then
                    errMsg = "管理情報の取得に失敗"

                    statusTable.Rows.Add()
                    statusTable.Rows(0)("StatusCode") = "-1"
                    statusTable.Rows(0)("ErrMsg") = "UTL_E10001"

                    Logger.AppLog.Error(active_kanriInfo.Item("active_appId") _
                           , active_kanriInfo.Item("user_kanriUserId") _
                           , errMsg)
                    returnSessionInfoObj = Nothing
                    Exit Try
                End If

            End If

            wsUrl = String.Empty

            'サイトが指定されていない場合はルートサイトのアドレス
            If String.IsNullOrEmpty(active_kanriInfo.Item("kaisha_siteaddress")) Then
                wsUrl = rootSite
            Else
                '下層サイトURL情報からWebServiceのURLを取得する。
                wsUrl = active_kanriInfo.Item("kaisha_siteaddress").ToString
            End If

            ' With site S and name N, the template's %SiteRootUrl% becomes S and %WebServiceName%
            ' becomes N.
            wsUrl = preWsdlUrl.Replace("%SiteRootUrl%", wsUrl).Replace("%WebServiceName%", webServiceLastName)

            ' The proxy type is looked up as UTL3AR01.N.N. Type.GetType with no assembly name
            ' searches only the calling assembly and mscorlib and gives Nothing when the type is
            ' not found, which makes CreateInstance throw into the Catch.
            Dim w As Type = Type.GetType(wsNameSpace + "." + webServiceLastName + "." + webServiceLastName)

            returnObj = New Object

            ' Calls the public parameterless constructor. The members set below are late-bound, so
            ' the proxy type must expose Url, CookieContainer, Credentials and PreAuthenticate.
            returnObj = Activator.CreateInstance(w, BindingFlags.CreateInstance, Nothing, Nothing, Nothing)
            returnObj.Url = wsUrl
            returnObj.CookieContainer = New System.Net.CookieContainer

            ' The cast only succeeds when the proxy derives from WebClientProtocol; otherwise it
            ' throws into the Catch.
            Dim proto As WebClientProtocol = returnObj

            ' WebServiceタイムアウト設定
            proto.Timeout = Val(ConfigReader.getConfigStr("CLIENT_WEBSERVICE_TIMEOUT").ToString)
            If proto.Timeout = 0 Then
                ' タイムアウト設定値未設定の場合、デフォルトタイムアウト値
                proto.Timeout = 1000000
            End If

            ' Each proxy authenticates with the same service account and the configured domain.
            ' PreAuthenticate lets the credentials go with later requests without first waiting
            ' for a challenge.
            returnObj.Credentials = New System.Net.NetworkCredential(wsLoginUserName, wsLoginUserPassword, _
                                                    wsLoginDomain)
            returnObj.PreAuthenticate = True

            returnSessionInfoObj = returnObj
        Catch ex As Exception
            ' Any failure in the proxy setup is logged to both logs with status UTL_E10002.
            ' Nothing is returned, because returnSessionInfoObj has not yet been set.
            Logger.AppLog.Error("UTL2BW01" _
                                , "WebServiceConector getService" _
                                , ex.Message)

            statusTable.Rows.Add()
            statusTable.Rows(0)("StatusCode") = "-1"
            statusTable.Rows(0)("ErrMsg") = "UTL_E10002"

            Logger.WSMessageLog.Info(active_kanriInfo.Item("active_appId") _
                                   , active_kanriInfo.Item("user_kanriUserId") _
                                   , "DataAccessServiceB" _
                                   , "DoAccess" _
                                   , ex.Message)

        End Try

        resultDataSet.Tables.Add(statusTable)

        Logger.AppLog.Debug("UTL2BW01" _
                            , "WebServiceConector getService" _
                            , "結果リターン（終了）")

        ' Callers must check for Nothing, which marks both the missing-user case and the
        ' setup-failure case.
        Return returnSessionInfoObj

    End Function


End Class
