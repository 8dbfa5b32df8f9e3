<%-- Stand-in for the secondary data centre's DataAccessService (class in StubServer.dll, DataAccessService.vb). --%>
<%@ WebService Class="StubServer.DataAccessService" %>
