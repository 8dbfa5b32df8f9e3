Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports UTL2WC02
Imports Xunit

' UTL3AS01, behind the licence check (shared/DESIGN.md "Licence policy"): the steps of
' StartingCommunicator.RegistTerminalInformation after the licence ID and its status, run in its
' order with the ID the check hands on: the machine's OS, .NET and suite versions, the brand name
' (UTL2WC020806/020807/020808) written to %APPDATA%\CASH RADAR for SaaS\conf\brand.config, and
' the terminal record's update (UTL2WC020002).
Public Class TerminalInformationTests
    Implements IDisposable

    Private ReadOnly appData As String = Path.Combine(Path.GetTempPath(), "UTL3AS01_term_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedAppData As String = Environment.GetEnvironmentVariable("APPDATA")

    Public Sub New()
        ' A partner company (FC) with its brand, its customer with a brand of its own, and a
        ' customer without a partner.
        StubServer.Insert("kokyaku", "kokyaku_id", 9411, "kokyaku_cd", "AS01FC", "brand_name", "FCブランド")
        StubServer.Insert("kokyaku", "kokyaku_id", 9412, "kokyaku_cd", "AS01AO", "fc_kokyaku_id", 9411, "brand_name", "AOブランド")
        StubServer.Insert("kokyaku", "kokyaku_id", 9413, "kokyaku_cd", "AS01NF", "brand_name", "自社ブランド")
        Environment.SetEnvironmentVariable("APPDATA", appData)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("APPDATA", savedAppData)
        If Directory.Exists(appData) Then Directory.Delete(appData, True)
    End Sub

    ''' <summary>A terminal registered under the customer; returns its licence ID.</summary>
    Private Shared Function Terminal(ByVal kokyakuCd As String, ByVal kokyakuType As String, ByVal groupId As String) As String
        Dim licenceId As String = "PC-AS01-" & Guid.NewGuid().ToString("N")
        StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", licenceId, "hash_id", "HASH-" & licenceId, "pc_kanri_status", "0",
                          "kokyaku_cd", kokyakuCd, "kokyaku_type", kokyakuType, "group_id", groupId)
        Return licenceId
    End Function

    ''' <summary>A private step of StartingCommunicator; ByRef values come back in args.</summary>
    Private Shared Function [Step](ByVal sc As StartingCommunicator, ByVal name As String, ByVal ParamArray args As Object()) As Object
        Return GetType(StartingCommunicator).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(sc, args)
    End Function

    <Fact>
    Public Sub MachineAndBrandGoToTheTerminalRecordAndBrandConfig()
        Dim licenceId As String = Terminal("AS01AO", "4", "G1")
        Dim versionFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CASH RADAR for SaaS", "dranolix_version.config")
        Dim savedVersion As String = If(File.Exists(versionFile), File.ReadAllText(versionFile), Nothing)
        Directory.CreateDirectory(Path.GetDirectoryName(versionFile))
        File.WriteAllText(versionFile, "<configuration><appSettings><add key=""all_version"" value=""3.1.0.0"" /></appSettings></configuration>")
        Dim os As String = Nothing, net As String = Nothing, version As String = Nothing
        Try
            Using closer As New DialogCloser(DialogResult.OK), sc As New StartingCommunicator()
                Assert.True(sc.GetOsInformation(os))
                Assert.True(sc.GetDotNetFrameworkInformation(net))
                Assert.True(sc.GetDranolixVersionInformation(version))
                Dim brand As Object() = {licenceId, Nothing}
                Assert.True(CBool([Step](sc, "GetBrandName", brand)))
                Assert.False(CBool([Step](sc, "ChkBrandConfig")))
                [Step](sc, "CrtBrandConfig")
                Assert.True(CBool([Step](sc, "SetBrandName", brand(1))))
                Assert.True(CBool([Step](sc, "UpdateTerminalInformation", New Object() {New String() {licenceId, "HASH-" & licenceId, os, net, version}})))
                Assert.Empty(closer.Seen)
            End Using
        Finally
            If savedVersion Is Nothing Then File.Delete(versionFile) Else File.WriteAllText(versionFile, savedVersion)
        End Try

        Dim doc As New XmlDocument
        doc.Load(Path.Combine(appData, "CASH RADAR for SaaS", "conf", "brand.config"))
        Assert.Equal("FCブランド", CType(doc.SelectSingleNode("/configuration/appSettings/add[@key='BrandName']"), XmlElement).GetAttribute("value"))
        Dim row As DataRow = StubServer.Query("SELECT os_info, dotnet_info, app_info FROM pc_kanri WHERE pc_kobetsu_licence_id = @id", "id", licenceId).Rows(0)
        Assert.Equal({os, net, "3.1.0.0"}, row.ItemArray.Select(Function(v) v.ToString()).ToArray())
    End Sub

    ''' <summary>
    ''' Where the brand comes from: a direct customer (type 1) has its own; an in-house one (type 4)
    ''' takes its partner's, through the group's query (020807, its own where it has no partner)
    ''' when it has a group and through 020808 when it has none; no brand gives the default.
    ''' </summary>
    <Theory>
    <InlineData("AS01AO", "1", Nothing, "AOブランド")>
    <InlineData("AS01AO", "4", Nothing, "FCブランド")>
    <InlineData("AS01NF", "4", Nothing, "CASH RADAR PBシステム")>
    <InlineData("AS01NF", "4", "G1", "自社ブランド")>
    Public Sub BrandNameFollowsTheCustomerType(ByVal kokyakuCd As String, ByVal kokyakuType As String, ByVal groupId As String, ByVal expected As String)
        Dim brand As Object() = {Terminal(kokyakuCd, kokyakuType, groupId), Nothing}
        Using sc As New StartingCommunicator()
            Assert.True(CBool([Step](sc, "GetBrandName", brand)))
        End Using
        Assert.Equal(expected, brand(1))
    End Sub

End Class
