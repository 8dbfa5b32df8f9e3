<%-- Stand-in for the secondary data centre's ProgramMaintenance service (class in StubServer.dll, ProgramMaintenance.vb). --%>
<%@ WebService Class="StubServer.ProgramMaintenance" %>
