<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoContenedor" %>
<html>
<head><title>Surtido de contenedores</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    <input type="button" value="Contenedor" id="cmdContenedor" runat="server" />
    Documento de ingreso <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Documento referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="button" value="Documento referencia" id="cmdDocumentoReferencia" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    <input type="button" value="Lote proveedor" id="cmdLoteProveedor" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:ButtonColumn DataTextField="IDContenedor" HeaderText="IDContenedor" CommandName="Select" SortExpression="IDContenedor" />
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Pallet a surtir <asp:TextBox id="txtIDConjuntoASurtir" runat="server" ReadOnly="True" />
    Tipo de movimiento <asp:RadioButtonList id="rblTipoMovimiento" runat="server">
        <asp:ListItem Value="0" Selected="True">Surtir contenedor</asp:ListItem>
        <asp:ListItem Value="1">Surtir en unidades</asp:ListItem>
        <asp:ListItem Value="2">Ingreso a almacén</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplica movimiento" id="cmdAplicaMovimiento" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
