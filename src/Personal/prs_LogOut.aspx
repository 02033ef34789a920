<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prs_LogOut" %>
<html>
<head><title>Salir del sistema</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar" runat="server" />
</form>
</body>
</html>
