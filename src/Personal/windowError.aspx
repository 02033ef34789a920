<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.windowError" %>
<html>
<head><title>windowError</title></head>
<body>
<form id="Form1" runat="server">
    <input type="submit" value="cmdImprimir" id="cmdImprimir" runat="server" />
    <asp:TextBox id="txtMsg" runat="server" />
    <asp:Label id="lblTitulo" runat="server" />
    <input type="submit" value="cmdClose" id="cmdClose" runat="server" />
</form>
</body>
</html>
