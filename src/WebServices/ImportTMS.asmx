<%@ WebService Language="C#" Class="LORSANIX.ImportTMS" %>
