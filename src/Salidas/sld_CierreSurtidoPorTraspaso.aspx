<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierreSurtidoPorTraspaso" %>
<html>
<head><title>sld_CierreSurtidoPorTraspaso</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblLicencia" runat="server" />
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <asp:TextBox id="txtAndenID" runat="server" />
    <input type="submit" value="Button1" id="Button1" runat="server" />
    <input type="submit" value="Submit1" id="Submit1" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdAnden" id="cmdAnden" runat="server" />
</form>
</body>
</html>
