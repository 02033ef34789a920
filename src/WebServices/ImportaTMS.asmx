<%@ WebService Language="C#" Class="LORSANIX.ImportaTMS" %>
