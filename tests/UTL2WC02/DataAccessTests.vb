Imports UTL2WC02
Imports Xunit

' UTL2WC02: DataAccessor sends each SQL ID with its named parameters to DoAccess of the
' DataAccessService at the site of the management information (SuperWebServiceConnector) and hands
' back the result tables, the counts and the errors.
Public Class DataAccessTests

    ''' <summary>The management information the first registration passes (InitialRegister.New).</summary>
    Friend Shared Function KanriInfo(ByVal site As String, Optional ByVal appId As String = "UTL2WC02", Optional ByVal userId As String = "未ログイン") As Hashtable
        Dim info As New Hashtable()
        info("com_licenceId") = "未取得"
        info("user_kanriUserId") = userId
        info("user_kokyakuCd") = "未ログイン"
        info("kaisha_kokyakuCd") = ""
        info("kaisha_siteaddress") = site
        info("active_appId") = appId
        Return info
    End Function

    <Fact>
    Public Sub QueryStatementAndBatchReachTheServiceWithTheirParameters()
        Dim id As String = Guid.NewGuid().ToString("N").Substring(0, 10)
        StubServer.Insert("pc_kanri", "pc_kobetsu_licence_id", "L" & id, "kokyaku_cd", "K" & id, "kokyaku_type_strictly", "EU", "kokyaku_type", "1", "group_id", "G1")

        Using accessor As New DataAccessor(KanriInfo(""))
            Dim q As IDataQueryResult = accessor.ExecuteQuery("UTL2WC020103", {"PcLicenceId"}, {"L" & id})
            Assert.Equal(0, q.ResultCode)
            Assert.Equal(1, q.DataSet.Tables(0).Rows.Count)
            Assert.Equal("EU", q.UniqueResult)
            Assert.Equal("G1", q.FirstRow("group_id"))

            Dim n As IDataNonQueryResult = accessor.ExecuteNonQuery("UTL2WC020002", {"PcLicenceId", "HashId", "OsInfo", "DotNetInfo", "DranolixInfo"}, {"L" & id, "H" & id, "os", "net", "2.5"})
            Assert.Equal(0, n.ResultCode)
            Assert.Equal(1, n.AffectedRowCount)
            Assert.Equal("os", StubServer.Query("SELECT os_info FROM pc_kanri WHERE hash_id = @h", "h", "H" & id).Rows(0)(0))

            ' As RegistAllDataUnified sends its statements: one call, one table per entry in order.
            Dim batch As New BatchSqlInfo()
            batch.Add("UTL2WC020606", {"SeqKanriGroupId", "KokyakuCd"}, {"G" & id, "K" & id})
            batch.Add("UTL2WC020609", {"SeqCommGroupId", "KokyakuCd"}, {"C" & id, "K" & id})
            batch.Add("UTL2WC020802", {"KokyakuCd"}, {"K" & id})
            Dim b As IDataNonQueryResult = accessor.ExecuteNonQuery(batch)
            Assert.Equal(0, b.ResultCode)
            Assert.Equal({1, 0}, {b.DataSet.Tables(0).Rows(0)(0), b.DataSet.Tables(2).Rows(0)(0)})
            Assert.Equal(3, b.DataSet.Tables.Count)
            Assert.Equal(0, b.AffectedRowCount(2))
            Assert.Equal(1, StubServer.Query("SELECT * FROM kanri_group WHERE kanri_group_id = @g", "g", "G" & id).Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FailuresComeBackAsTheResultCodeAndMessages()
        Dim id As String = Guid.NewGuid().ToString("N").Substring(0, 10)
        Using accessor As New DataAccessor(KanriInfo(""))
            ' The database refuses the second row with the same key.
            Dim params As Object() = {"G" & id, "K" & id}
            Assert.Equal(0, accessor.ExecuteNonQuery("UTL2WC020606", {"SeqKanriGroupId", "KokyakuCd"}, params).ResultCode)
            Dim r As IDataNonQueryResult = accessor.ExecuteNonQuery("UTL2WC020606", {"SeqKanriGroupId", "KokyakuCd"}, params)
            Assert.Equal(1, r.ResultCode)
            Assert.Contains("UNIQUE", r.SQLErrorMessage)
            Assert.Contains("UNIQUE", r.ErrorMessage)
        End Using

        ' A site that stops answering during a session: the failed status keeps the session, so
        ' it can be closed when the site answers again.
        Using accessor As New DataAccessor(KanriInfo(""))
            Dim session As String = accessor.Open().SessionID
            Dim service As Object = GetType(DataAccessor).GetField("Service", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(accessor)
            Dim url As String = service.Url
            service.Url = "http://127.0.0.1:9/none"
            Assert.Equal(1, accessor.ExecuteQuery("UTL2WC020401").ResultCode)
            service.Url = url
            Assert.Equal(session, accessor.SessionID)
            Assert.Equal(0, accessor.Close().ResultCode)
        End Using

        ' A site that does not answer: the accessor makes up the failed status itself.
        Using accessor As New DataAccessor(KanriInfo("http://127.0.0.1:9/none"))
            Dim r As IDataQueryResult = accessor.ExecuteQuery("UTL2WC020401")
            Assert.Equal(1, r.ResultCode)
            Assert.Equal("System.Net.WebException", r.ErrorType)
            Assert.False(String.IsNullOrEmpty(r.ErrorMessage))
        End Using

        ' A program outside ssoPassAppId without a logged-in user gets no service at all.
        Using accessor As New DataAccessor(KanriInfo("", "UTL3PM01", ""))
            Dim r As IDataQueryResult = accessor.ExecuteQuery("UTL2WC020401")
            Assert.Equal(1, r.ResultCode)
            Assert.Equal("System.NullReferenceException", r.ErrorType)
        End Using
    End Sub

End Class
