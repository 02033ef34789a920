<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_ControlCalidad" %>
<html>
<head><title>Control de calidad</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    Pallet: <asp:TextBox id="txtIDConjunto" runat="server" />
    Documento de ingreso: <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Documento de referencia: <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    Lote interno: <asp:TextBox id="txtLoteInterno" runat="server" />
    Observación: <asp:TextBox id="txtObservacion" runat="server" />
    Todos: <asp:CheckBox id="chkAsigAll" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" ShowFooter="True" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicación" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Estado de calidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="Lote interno" SortExpression="LoteInterno" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="Lote fabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="Lote proveedor" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:TemplateColumn HeaderText="Cantidad a cambiar"><ItemTemplate> <asp:TextBox id="txtCantidadCalidad" runat="server" /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Detalle"><ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "mi_ConjuntoDet.aspx?IDConjunto=" + DataBinder.Eval(Container.DataItem, "IDConjunto") + "&IDBodega=" + txtIDBodega.Text + "&IDConjuntoFiltro=" + txtIDConjunto.Text + "&DocumentoIngreso=" + txtDocumentoIngreso.Text + "&IDProducto=" + txtIDProducto.Text + "&IDUbicacion=" + txtIDUbicacion.Text + "&LoteInterno=" + txtLoteInterno.Text + "&IDEstadoCalidad=" + txtIDEdoCalidad.Text + "&Url=mi_ControlCalidad.aspx" %>' /></ItemTemplate></asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Seleccionar"><ItemTemplate> <asp:CheckBox id="chkAsig" runat="server" /></ItemTemplate></asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Pallet" id="cmdConjunto" runat="server" />
    <input type="button" value="Documento de referencia" id="cmdDocumentoReferencia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_DocumentoReferenciaDMI.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    <input type="button" value="Lote interno" id="cmdLoteInterno" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Observación" id="cmdObservacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtObservacion&amp;campoDesc=' + encodeURIComponent(document.Form1.txtObservacion.value), 'Texto', 'width=500,height=400')" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="submit" value="Control de calidad" id="cmdControlCalidad" runat="server" />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    Estado de calidad: <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEstadoCalidad" runat="server" />
    Motivo de control de calidad: <asp:TextBox id="txtIDMotivoControlCalidad" runat="server" />
    Nombre motivo: <asp:TextBox id="txtNombreMotivoControlCalidad" runat="server" />
    <input type="button" value="Motivo de control de calidad" id="cmdMotivoControlCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=MotivoControlCalidad', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Confirma: <asp:TextBox id="txtConfirma" runat="server" />
    Nivel de impresión: <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEdoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=600,height=500,scrollbars=yes')" />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEdoCalidad" runat="server" />
    Estado de calidad: <asp:TextBox id="txtIDEdoCalidad" runat="server" />
    Lote proveedor: <asp:TextBox id="txtLoteProveedor" runat="server" />
    Lote fabricante: <asp:TextBox id="txtLoteFabricante" runat="server" />
</form>
</body>
</html>
