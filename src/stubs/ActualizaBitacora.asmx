<%-- Stand-in for the TMS web service ActualizaBitacora (HOSTS.md H5); code in stubs/Tms/ActualizaBitacora.vb, built into bin/StubTms.dll --%>
<%@ WebService Language="C#" Class="StubTms.ActualizaBitacora, StubTms" %>
