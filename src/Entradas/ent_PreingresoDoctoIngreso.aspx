<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_PreingresoDoctoIngreso" %>
<html>
<head><title>ent_PreingresoDoctoIngreso</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="submit" value="cmdBodega" id="cmdBodega" runat="server" />
    <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <asp:Button id="cmdAplicaFiltro" runat="server" />
    <asp:TextBox id="txtDocto" runat="server" />
    <asp:DropDownList id="ddlDetalleIngreso" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtCantidadImportada" runat="server" />
    <asp:TextBox id="txtEtiquetasImpresas" runat="server" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <asp:Button id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
