<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_TraspasoAutomaticoProducto" %>
<html>
<head><title>Traspaso automático por producto</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    Pallet: <asp:TextBox id="txtIDConjunto" runat="server" />
    <input type="button" value="Pallet" id="cmdConjunto" runat="server" />
    Pallet a traspasar: <asp:TextBox id="txtIDConjuntoTraspasar" runat="server" />
    Documento de ingreso: <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Documento de referencia: <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="button" value="Documento de referencia" id="cmdDocumentoReferencia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_DocumentoReferenciaDMI.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Lote proveedor: <asp:TextBox id="txtLoteProveedor" runat="server" />
    Lote fabricante: <asp:TextBox id="txtLoteFabricante" runat="server" />
    Lote interno: <asp:TextBox id="txtLoteInterno" runat="server" />
    <input type="button" value="Lote interno" id="cmdLoteInterno" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    Ubicación destino: <asp:TextBox id="txtIDUbicacionDestino" runat="server" />
    <input type="button" value="Ubicación destino" id="cmdUbicacionDestino" runat="server" />
    <input type="submit" value="Traspasar" id="cmdTraspasar" runat="server" />
    Todos: <asp:CheckBox id="chkAsigAll" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" ShowFooter="True" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:TemplateColumn HeaderText="Traspasar"><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Cantidad a traspasar"><ItemTemplate> <asp:TextBox id="txtGrid" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicación" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Estado de calidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="Lote interno" />
            <asp:BoundColumn DataField="IDContenedor" HeaderText="Contenedor" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" HeaderText="Seleccionar" />
            <asp:TemplateColumn HeaderText="Detalle"><ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "mi_ConjuntoDet.aspx?IDConjunto=" + DataBinder.Eval(Container.DataItem, "IDConjunto") + "&IDBodega=" + txtIDBodega.Text + "&IDConjuntoFiltro=" + txtIDConjunto.Text + "&DocumentoIngreso=" + txtDocumentoIngreso.Text + "&IDProducto=" + txtIDProducto.Text + "&IDUbicacion=" + txtIDUbicacion.Text + "&LoteInterno=" + txtLoteInterno.Text + "&Url=mi_TraspasoAutomaticoProducto.aspx" %>' /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
