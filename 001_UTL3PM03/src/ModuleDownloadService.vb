''' <summary>
''' Wraps a SOAP client for the ProgramMaintenance web service. The base class constructor builds
''' the client, points its Url at a configured template, and attaches a fresh cookie container and
''' network credentials. The derived class exposes three calls, each of which passes its argument
''' straight to the service and returns the result unchanged. Each instance owns one client, so
''' cookies persist across calls made through the same object.
''' </summary>
Friend Class ModuleDownloadService
    Inherits SuperClassWebService

    Friend Function GetModule(ByRef fileId As String) As Byte()
        Dim ret() As Byte = PMWebService.DownloadModule(fileId)
        Return ret
    End Function

    Friend Function GetTotalVersion() As String
        Dim ret As String = PMWebService.FindRecentTotalVersion()

        Return ret
    End Function

    Friend Function GetSelectHashId(ByRef pcKobetsuLicenceId As String) As String
        Dim ret As String = PMWebService.SelectHashId(pcKobetsuLicenceId)

        Return ret
    End Function
End Class

Public Class SuperClassWebService

#Region "フィールド定義"

    ''' <summary>
    ''' Webサービス実体
    ''' </summary>
    Private _WebService As ProgramMaintenanceWebService.ProgramMaintenance

#End Region

#Region "プロパティ定義"

    ''' <summary>
    ''' ws
    ''' </summary>
    Public ReadOnly Property PMWebService() As ProgramMaintenanceWebService.ProgramMaintenance
        Get
            Return _WebService
        End Get
    End Property

#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()

        '' フィールド定義
        _WebService = New ProgramMaintenanceWebService.ProgramMaintenance
        ''　Webサービスの初期化
        _WebService = CType(InitiarizeWebService(_WebService), ProgramMaintenanceWebService.ProgramMaintenance)

    End Sub


    ''' <summary>
    ''' Webサービスの初期化
    ''' </summary>
    ''' <param name="ws">ws</param>
    ''' <returns>ws</returns>
    Public Function InitiarizeWebService(ByRef ws As ProgramMaintenanceWebService.ProgramMaintenance) As System.Web.Services.Protocols.SoapHttpClientProtocol

        Dim loginId As String = "<LOGIN_ID>"        '通信用LoginID
        Dim loginPW As String = "<LOGIN_PASSWORD>"  '通信用LoginPW

        Dim domain As String = ConfigReader.getConfigStr("domain").ToString
        Dim siteRootUrl As String = ConfigReader.getConfigStr("defaultDomain").ToString
        Dim webServiceUrl As String = ConfigReader.getConfigStr("webServiceUrl").ToString

        ' Fills both placeholders in the configured template: with a template
        ' "%SiteRootUrl%/svc/%WebServiceName%.asmx" and a root "R", the Url becomes
        ' "R/svc/ProgramMaintenance.asmx".
        ws.Url = webServiceUrl.Replace("%SiteRootUrl%", siteRootUrl).Replace("%WebServiceName%", "ProgramMaintenance")
        ' A new container per client keeps cookies only across calls on this instance.
        ws.CookieContainer = New System.Net.CookieContainer
        ws.Credentials = New System.Net.NetworkCredential(loginId, loginPW, domain)

        Return ws

    End Function


End Class
