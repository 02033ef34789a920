<%@ WebService Language="C#" Class="LORSANIX.IngresoWMS, LORSANIX" %>
