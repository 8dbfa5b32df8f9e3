' Base class that creates and configures one SOAP proxy per instance for the derived service
' wrappers. The constructor passes the field's proxy to InitiarizeWebService, which sets its URL
' from config templates, gives it a new cookie container and network credentials, and returns the
' same object.
Imports System.Net
Imports System.Web.Services.Protocols
Imports UTL2LO02
Public Class SuperClassWebService

    Private webService As New ProgramMaintenanceWebService.ProgramMaintenance
    Public ReadOnly Property PMWebService() As ProgramMaintenanceWebService.ProgramMaintenance
        Get
            Return webService
        End Get
    End Property

    Public Sub New()

        webService = DirectCast(InitiarizeWebService(webService), ProgramMaintenanceWebService.ProgramMaintenance)

    End Sub

    Public Function InitiarizeWebService(ByRef ws As ProgramMaintenanceWebService.ProgramMaintenance) As SoapHttpClientProtocol

        'WebServerの認証ID(UserId)PW(Password)ドメイン
        Dim UserId As String = "YOUR_USER_ID"
        Dim Password As String = "YOUR_PASSWORD"
        Dim evbedorDomain As String = ConfigReader.getConfigStr("domain").ToString
        Dim targetPage As String = ConfigReader.getConfigStr("defaultDomain").ToString
        'targetPageもconfigに書かれてるのでそこからよみこむ
        Dim webServiceUrl As String = ConfigReader.getConfigStr("webServiceUrl").ToString
        ' The configured URL is a template: %SiteRootUrl% is replaced by the defaultDomain value
        ' and %WebServiceName% by ProgramMaintenance.
        Dim readUrl As String = webServiceUrl.Replace("%SiteRootUrl%", targetPage).Replace("%WebServiceName%", "ProgramMaintenance")

        ws.Url = readUrl
        ' A new container per proxy keeps cookies only between calls made through this instance.
        ws.CookieContainer = New CookieContainer()
        ws.Credentials = New NetworkCredential(userName:=UserId, password:=Password, domain:=evbedorDomain)

        InitiarizeWebService = ws

    End Function

End Class
