<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierraEmbarqueRemision" %>
<html>
<head><title>sld_CierraEmbarqueRemision</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <input type="submit" value="cmdBodegaID" id="cmdBodegaID" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtIDAnden" runat="server" />
</form>
</body>
</html>
