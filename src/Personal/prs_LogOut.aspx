<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_LogOut" %>
<html>
<head><title>prs_LogOut</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
</form>
</body>
</html>
