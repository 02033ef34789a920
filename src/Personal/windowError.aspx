<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.windowError" %>
<html>
<head><title>Error</title></head>
<body>
<form id="Form1" runat="server">
    <input type="submit" value="Imprimir" id="cmdImprimir" runat="server" />
    Mensaje <asp:TextBox id="txtMsg" runat="server" />
    <asp:Label id="lblTitulo" runat="server" />
    <input type="submit" value="Cerrar" id="cmdClose" runat="server" />
</form>
</body>
</html>
