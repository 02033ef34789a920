<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_AnalizadorConsultasPass" %>
<html>
<head><title>Password del analizador de consultas</title></head>
<body>
<form id="Form1" runat="server">
    Password <asp:TextBox id="txtPassword" runat="server" TextMode="Password" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="window.close()" />
</form>
</body>
</html>
