<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.bit_BitacoraWebService" %>
<html>
<head><title>bit_BitacoraWebService</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtFechaInicial" runat="server" />
    <span id="cmdFechaInicial" runat="server"></span>
    <asp:TextBox id="txtFechaFinal" runat="server" />
    <span id="cmdFechaFinal" runat="server"></span>
    <asp:Button id="BtnAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True"></asp:DataGrid>
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
