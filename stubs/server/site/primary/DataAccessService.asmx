<%-- Stand-in for the primary data centre's DataAccessService (class in StubServer.dll, DataAccessService.vb). --%>
<%@ WebService Class="StubServer.DataAccessService" %>
