' Stand-in for the company's ProgramMaintenance service (SOAP 1.1, the namespace and the operations of
' the clients' proxy, 004 DataAccessService/Reference.vb). The module lists come from the tables
' "module" (application modules) and "pgm_module" (program-maintenance modules), a module's zip from
' out/server/modules/<file_id>.zip, the total version from the table "total_version" and the PCs'
' total versions go to "pc_kanri". It issues no licence: SelectHashId always answers with a fault.
Imports System.IO
Imports System.Web.Services
Imports System.Web.Services.Protocols

<WebService(Namespace:="https://saas.example/")>
Public Class ProgramMaintenance
    Inherits WebService

    Private Shared Function Query(ByVal sqlId As String, ByVal ParamArray pairs As Object()) As DataTable
        Using connection = Database.Open()
            Return Database.Query(connection, Nothing, Database.Entry(sqlId), Database.FromPairs(pairs))
        End Using
    End Function

    Private Shared Function ModuleList(ByVal sqlId As String) As DataSet
        Dim result As New DataSet("ModuleList")
        result.Tables.Add(Query(sqlId))
        Return result
    End Function

    <WebMethod()>
    Public Function FindRecentModuleList() As DataSet
        Return ModuleList("PM_ModuleList")
    End Function

    <WebMethod()>
    Public Function FindRecentPgmModuleList() As DataSet
        Return ModuleList("PM_PgmModuleList")
    End Function

    <WebMethod()>
    Public Function DownloadModule(ByVal fileId As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(Database.ModulesDir, Path.GetFileName(fileId) & ".zip"))
    End Function

    <WebMethod()>
    Public Function FindRecentTotalVersion() As String
        Dim table As DataTable = Query("PM_TotalVersion")
        Return If(table.Rows.Count = 0, String.Empty, table.Rows(0)(0).ToString())
    End Function

    <WebMethod()>
    Public Function UpdateTotalVersion(ByVal pcKobetsuLicenceId As String, ByVal recentTotalVer As String) As Integer
        Using connection = Database.Open()
            Return Database.Execute(connection, Nothing, Database.Entry("PM_UpdateTotalVersion"),
                                    Database.FromPairs("PcLicenceId", pcKobetsuLicenceId, "TotalVersion", recentTotalVer))
        End Using
    End Function

    <WebMethod()>
    Public Function SelectHashId(ByVal pcKobetsuLicenceId As String) As String
        Throw New SoapException("The stand-in server issues no licence.", SoapException.ServerFaultCode)
    End Function

End Class
