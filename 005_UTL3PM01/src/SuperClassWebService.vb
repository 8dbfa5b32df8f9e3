' Base class giving each derived service one ProgramMaintenance SOAP proxy, set up in the
' constructor with a URL, cookie container and network credentials built from configuration
' values.
Imports System.Web.Services.Protocols
Imports System.Net

Public Class SuperClassWebService

#Region "変数定義"
#End Region

#Region "プロパティ定義"
    ''' <summary>
    ''' The field initializer runs before the constructor body, so InitiarizeWebService always
    ''' receives an existing proxy instance.
    ''' </summary>
    Private webService As New ProgramMaintenanceWebService.ProgramMaintenance

    Public ReadOnly Property PMWebService As ProgramMaintenanceWebService.ProgramMaintenance
        Get
            Return webService
        End Get
    End Property

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ。
    ''' </summary>
    Public Sub New()
        webService = Me.InitiarizeWebService(webService)
    End Sub

#End Region

#Region "関数定義"

    ''' <summary>
    ''' Webサービス初期化処理
    ''' </summary>
    ''' <param name="ws"></param>
    ''' <returns></returns>
    Public Function InitiarizeWebService(ByRef ws As ProgramMaintenanceWebService.ProgramMaintenance) As SoapHttpClientProtocol

        Dim wsUserId As String = "YOUR_WS_USER_ID"
        Dim wsPassword As String = "YOUR_WS_PASSWORD"
        Dim wsDomain As String = ConfigReader.getConfigStr("domain").ToString
        Dim defUrl As String = ConfigReader.getConfigStr("defaultDomain").ToString
        Dim wsUrl As String = ConfigReader.getConfigStr("webServiceUrl").ToString

        ' Both placeholders are replaced: a webServiceUrl of %SiteRootUrl%/ws/%WebServiceName%
        ' with a defaultDomain of X yields X/ws/ProgramMaintenance.
        ws.Url = wsUrl.Replace("%SiteRootUrl%", defUrl).Replace("%WebServiceName%", "ProgramMaintenance")
        ws.CookieContainer = New CookieContainer
        ws.Credentials = New NetworkCredential(wsUserId, wsPassword, wsDomain)

        Return ws

    End Function

#End Region

End Class
