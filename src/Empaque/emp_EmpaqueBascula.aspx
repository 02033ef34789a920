<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_EmpaqueBascula" %>
<html>
<head><title>emp_EmpaqueBascula</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:DropDownList id="ddlTipoEtiqueta" runat="server" AutoPostBack="True">
        <asp:ListItem>Etiqueta Caja</asp:ListItem>
        <asp:ListItem>Etiqueta Detalle</asp:ListItem>
    </asp:DropDownList>
    <asp:Label id="lblIDEtiquetaEmpaqueDetalle" runat="server" />
    <asp:DropDownList id="ddlIDEtiquetaEmpaqueDetalle" runat="server" />
    <asp:Button id="cmdBasculas" runat="server" />
    <asp:DropDownList id="ddlBascula" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <input type="submit" value="cmdEmpaque" id="cmdEmpaque" runat="server" />
    <input type="submit" value="cmdAplicaFiltro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="cmdDeshacerEmpaque" id="cmdDeshacerEmpaque" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True"></asp:DataGrid>
    <input type="submit" value="Button3" id="Button3" runat="server" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
