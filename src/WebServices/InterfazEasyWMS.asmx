<%@ WebService Language="C#" Class="LORSANIX.InterfazEasyWMS" %>
