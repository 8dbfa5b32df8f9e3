' Builds configured web-service proxy objects for callers. The shared constructor runs
' InitializeWebService once, before the class is first used, filling shared fields with the login
' account, domain, default site and URL template. getWebService checks the management info, picks
' the site address, fills the URL template, creates the proxy by reflection from the fixed
' namespace and the service name, then sets its URL, cookies, timeout, credentials and
' pre-authentication. On any failure it logs and returns Nothing.
Imports UTL2LO03

Public Class SuperWebServiceConnector

    ''<summary>WebServiceログインアカウントのユーザー名を保持する</summary>
    Private Const WS_LOGIN_USER_NAME As String = "YOUR_WS_USER_NAME"
    ''<summary>WebServiceログインアカウントのパスワードを保持する</summary>
    Private Const WS_LOGIN_USER_PASSWORD As String = "YOUR_WS_USER_PASSWORD"
    ''<summary>WebServiceログインアカウントの情報を保持する</summary>
    Protected Shared wsLoginUserName As String = String.Empty
    ''' <summary>
    ''' These shared fields are filled once by InitializeWebService and read by every getWebService
    ''' call.
    ''' </summary>
    Protected Shared wsLoginUserPassword As String = String.Empty
    Protected Shared wsLoginDomain As String = String.Empty
    ''<summary>WebServiceのネームスペースを保持する</summary>
    Protected Shared wsNameSpace As String = String.Empty
    ''<summary>Webサービスの規定のサイトアドレスを保持する</summary>
    Protected Shared rootSite As String = String.Empty
    ''<summary>WebServiceのURLの書式を保持する</summary>
    Protected Shared preWsdlUrl As String = String.Empty


    ''<summary>
    ''SuperWebServiceConnectorが初めて呼ばれる時に、初期化処理を行う
    ''</summary>
    Shared Sub New()
        ' Because this runs in the shared constructor, a failure is only logged, the fields stay
        ' String.Empty, and the settings are not read again later in the process.
        Call InitializeWebService()
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>WebService接続情報の初期化
    ''' 設定ファイルからWebServiceへの接続情報を取得します。
    ''' </summary>
    ''' -------------------------------------------------------------------------------------------
    Private Shared Sub InitializeWebService()
        Try
            ' WebServiceログインアカウントに接続するためのユーザー情報を設定する
            wsLoginUserName = WS_LOGIN_USER_NAME
            wsLoginUserPassword = WS_LOGIN_USER_PASSWORD
            ' If getConfigStr returns Nothing, ToString throws; fields assigned before that point
            ' keep their values and the later ones stay empty.
            wsLoginDomain = ConfigReader.getConfigStr("domain").ToString()

            ' Used as the prefix of the type name resolved in getWebService.
            wsNameSpace = "UTL2WC02"
            rootSite = ConfigReader.getConfigStr("defaultDomain").ToString()
            ' The template carries the %SiteRootUrl% and %WebServiceName% placeholders filled in
            ' getWebService.
            preWsdlUrl = ConfigReader.getConfigStr("webServiceUrl").ToString()


        Catch oExcept As Exception
            Logger.AppLog.Error("UTL2BW01", "SuperWebServiceConnector Sub New", oExcept.Message)
        End Try
    End Sub

    ''' -------------------------------------------------------------------------------------------
    ''' <summary>Webサービスのロード
    ''' 指定されたWebServiceのプロキシを生成し、URL・タイムアウト・認証情報を設定します。
    ''' 失敗した場合はNothingを返します。
    ''' </summary>
    ''' <returns>Webサービスのプロキシ</returns>
    ''' -------------------------------------------------------------------------------------------
    Public Shared Function getWebService(ByVal webServiceLastName As String, ByVal active_kanriInfo As Hashtable) As Object
        Dim ws As Object
        Dim wsUrl As String
        Dim dataSet As DataSet = Nothing
        Dim table As DataTable = Nothing
        Dim rtn_getService As Object = Nothing
        Dim strErrMag As String


        Try
            ' The table records status "-1" and a message code when a check or the proxy setup
            ' fails.
            dataSet = New DataSet() 'データセット生成
            table = New DataTable() 'データテーブル生成
            table.TableName = "SessionStatusTable"
            table.Columns.Add(New DataColumn("StatusCode"))
            table.Columns.Add(New DataColumn("ErrMsg"))

            '管理情報が、ログイン直後（業務系システム稼働情報テーブルの登録以前）である可能性をかんがみて、
            'ユーザーIDの必須チェック（[0000000001]で初期化されることによる）
            'パスするAPIIDの設定ファイルのSSOパス対応(StundBy計画)
            If Array.IndexOf(ConfigReader.getConfigStr("ssoPassAppId").Split(","c), active_kanriInfo.Item("active_appId").ToString) = -1 Then
                ' Reached only when active_appId is not one of the comma-separated IDs of
                ' ssoPassAppId, so a listed ID skips the user ID check. A missing key makes
                ' ToString throw, which is handled by the Catch.
                If String.IsNullOrEmpty(active_kanriInfo.Item("user_kanriUserId").ToString()) Then
                    strErrMag = "管理情報の取得に失敗"
                    table.Rows.Add()                        'レコード追加
                    table.Rows(0).Item("StatusCode") = "-1" 'Error
                    table.Rows(0).Item("ErrMsg") = "UTL_E10001" 'Mbox表示メッセージ固定
                    Logger.AppLog.Error(active_kanriInfo.Item("active_appId"), active_kanriInfo.Item("user_kanriUserId"), strErrMag)
                    rtn_getService = Nothing
                    Exit Try
                End If
            End If

            'ルートサイトの規定値(設定ファイルから読込む)。もし、まだWebAging仮想ルートの業務コードが取得できてないならrootSiteとする。
            wsUrl = String.Empty
            ' A missing key yields Nothing, which IsNullOrEmpty treats like an empty string, so
            ' both fall back to the configured default site.
            If (String.IsNullOrEmpty(active_kanriInfo.Item("kaisha_siteaddress"))) Then
                wsUrl = rootSite
            Else
                wsUrl = active_kanriInfo.Item("kaisha_siteaddress").ToString
            End If

            ' Replace swaps every occurrence, so with site "S" and service "Svc" each
            ' %SiteRootUrl% becomes "S" and each %WebServiceName% becomes "Svc".
            wsUrl = preWsdlUrl.Replace("%SiteRootUrl%", wsUrl).Replace("%WebServiceName%", webServiceLastName)

            '動的にWebServiceインスタンスを生成するためにType宣言をする
            Dim wstype As Type = System.Type.GetType(wsNameSpace & "." & webServiceLastName & "." & webServiceLastName)

            'WebServiceインスタンスを生成
            ws = New Object
            ws = Activator.CreateInstance(wstype, System.Reflection.BindingFlags.CreateInstance, Nothing, Nothing, Nothing)

            'WebServiceへのアクセスURLとCookieContainerを設定
            ws.Url = wsUrl
            ' Url, CookieContainer, Credentials and PreAuthenticate are set late-bound on an
            ' Object, so a type without them fails at run time and ends in the Catch with Nothing
            ' returned.
            ws.CookieContainer = New System.Net.CookieContainer

            '各サービス毎のタイムアウトデフォルト値をSuperWebServiceConnector.vb内で規定するのは一元管理の意味で少し違和感があります。
            '2012/12/06 設定ファイル値をタイムアウト値とする
            Dim returnws As System.Web.Services.Protocols.WebClientProtocol = CType(ws, System.Web.Services.Protocols.WebClientProtocol)
            ' Timeout is in milliseconds; Val reads only a leading number, so "120000" gives
            ' 120000, while a non-numeric or empty setting gives 0, which the next line replaces
            ' with 1000000.
            returnws.Timeout = CInt(Val(ConfigReader.getConfigStr("CLIENT_WEBSERVICE_TIMEOUT").ToString))
            If returnws.Timeout = 0 Then returnws.Timeout = 1000000  '万が一設定が0の場合は既定値とする

            'WebService用のユーザー情報（Wst_user,WstServer）を設定
            ws.Credentials = New System.Net.NetworkCredential(wsLoginUserName, wsLoginUserPassword, wsLoginDomain) '2012/06/14 WS認証修正
            '2013/01/10 事前認証ON
            ws.PreAuthenticate = True

            ' Only this success path sets the return value; every failure leaves it Nothing.
            rtn_getService = ws

        Catch oExcept As Exception
            Logger.AppLog.Error("UTL2BW01", "WebServiceConector getService", oExcept.Message)

            ' The table is new on each call, so the added row is always index 0.
            table.Rows.Add()                             'レコード追加
            table.Rows(0).Item("StatusCode") = "-1"      'Error
            table.Rows(0).Item("ErrMsg") = "UTL_E10002"   'Mbox表示メッセージ固定

            Logger.WSMessageLog.Info(active_kanriInfo.Item("active_appId"), active_kanriInfo.Item("user_kanriUserId"), "DataAccessServiceB", "DoAccess", oExcept.Message)
        End Try
        ' Runs on every path, including the early Exit Try after a failed user-ID check.
        dataSet.Tables.Add(table)
        Logger.AppLog.Debug("UTL2BW01", "WebServiceConector getService", "結果リターン（終了）")
        Return rtn_getService

    End Function


End Class
