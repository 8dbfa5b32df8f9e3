<%-- Stand-in for the primary data centre's life-check page (class in StubServer.dll, LifeCheck.vb). --%>
<%@ WebHandler Class="StubServer.LifeCheck" %>
