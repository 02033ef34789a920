<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_EmpaqueBascula" %>
<html>
<head><title>Empaque con báscula</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Tipo de etiqueta <asp:DropDownList id="ddlTipoEtiqueta" runat="server" AutoPostBack="True">
        <asp:ListItem>Etiqueta Caja</asp:ListItem>
        <asp:ListItem>Etiqueta Detalle</asp:ListItem>
    </asp:DropDownList>
    <asp:Label id="lblIDEtiquetaEmpaqueDetalle" runat="server" />
    Etiqueta detalle <asp:DropDownList id="ddlIDEtiquetaEmpaqueDetalle" runat="server" />
    <asp:Button id="cmdBasculas" runat="server" Text="Básculas" />
    Báscula <asp:DropDownList id="ddlBascula" runat="server" AutoPostBack="True" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Etiqueta empaque <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    <input type="submit" value="Empaque" id="cmdEmpaque" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Deshacer empaque" id="cmdDeshacerEmpaque" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="True" ShowFooter="True"></asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
