<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_CierreInventarioInicial" %>
<html>
<head><title>Cierre de inventario inicial</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Total de ubicaciones: <asp:TextBox id="txtTotalUbicaciones" runat="server" /><br />
    <asp:Label id="lblUsuario" runat="server" /><br />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    Nombre tipo de ingreso: <asp:TextBox id="txtNombreTipoIngreso" runat="server" /><br />
    Tipo de ingreso: <asp:TextBox id="txtIDTipoIngreso" runat="server" /><br />
    <input type="button" value="..." id="cmdTipoIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoIngreso', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Nombre destino: <asp:TextBox id="txtNombreDestino" runat="server" /><br />
    Origen: <asp:TextBox id="txtIDOrigen" runat="server" /><br />
    <input type="button" value="..." id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Nombre origen: <asp:TextBox id="txtNombreOrigen" runat="server" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto">
                <ItemTemplate><asp:HyperLink id="hlConjunto" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDConjunto") %>' NavigateUrl='<%# "inv_InventarioInicialDet.aspx?IDConjunto=" + DataBinder.Eval(Container.DataItem, "IDConjunto") + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDTipoIngreso=" + txtIDTipoIngreso.Text + "&IDOrigen=" + txtIDOrigen.Text + "&TotalUbicaciones=" + txtTotalUbicaciones.Text + "&Url=inv_CierreInventarioInicial.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="NombreTipoContenedor" HeaderText="NombreTipoContenedor" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
</form>
</body>
</html>
