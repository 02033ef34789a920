<%@ WebService Language="C#" Class="LORSANIX.Interfaz, LORSANIX" %>
