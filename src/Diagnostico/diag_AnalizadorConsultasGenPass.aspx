<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_AnalizadorConsultasGenPass" %>
<html>
<head><title>Generar password del analizador de consultas</title></head>
<body>
<form id="Form1" runat="server">
    Password <asp:TextBox id="txtPassword" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
