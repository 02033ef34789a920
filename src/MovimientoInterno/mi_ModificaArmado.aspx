<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_ModificaArmado" %>
<html>
<head><title>Modificación de armado de pallet</title></head>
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
    Nivel de impresión: <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    Observación: <asp:TextBox id="txtObservacion" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" ShowFooter="True" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento de ingreso" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="Detalle de ingreso" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="Compañía" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="Cajas por pallet" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="Unidades por caja" />
            <asp:BoundColumn DataField="IDUnidadMedida" HeaderText="Unidad de medida" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" ButtonType="PushButton" />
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
    <input type="submit" value="Modificar" id="cmdModificar" runat="server" />
    Armado: <asp:DropDownList id="ddlArmado" runat="server" AutoPostBack="True" />
    Cajas por pallet actual: <asp:TextBox id="txtCajaXConjuntoAModificar" runat="server" />
    Unidades por caja actual: <asp:TextBox id="txtUnidadXCajaAModificar" runat="server" />
    Unidades por caja: <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Cajas por pallet: <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Compañía del pallet: <asp:TextBox id="txtIDCompaniaConjunto" runat="server" />
    Producto del pallet: <asp:TextBox id="txtIDProductoConjunto" runat="server" />
    Origen del pallet: <asp:TextBox id="txtIDOrigenConjunto" runat="server" />
    Pallet a modificar: <asp:TextBox id="txtIDConjuntoAModificar" runat="server" />
    Documento de ingreso del pallet: <asp:TextBox id="txtIDDocumentoIngresoConjunto" runat="server" />
    Tipo de ingreso del pallet: <asp:TextBox id="txtIDTipoIngresoConjunto" runat="server" />
    Armado: <asp:TextBox id="txtIDArmado" runat="server" />
    Cantidad del pallet: <asp:TextBox id="txtCantidadConjunto" runat="server" />
</form>
</body>
</html>
