<%-- Stand-in for the primary data centre's ProgramMaintenance service (class in StubServer.dll, ProgramMaintenance.vb). --%>
<%@ WebService Class="StubServer.ProgramMaintenance" %>
