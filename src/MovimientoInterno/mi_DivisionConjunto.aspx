<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_DivisionConjunto" %>
<html>
<head><title>División de pallet</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    Pallet: <asp:TextBox id="txtIDConjunto" runat="server" />
    Pallet a dividir: <asp:TextBox id="txtIDConjuntoADividir" runat="server" />
    Cantidad del pallet: <asp:TextBox id="txtCantidadDividir" runat="server" />
    Documento de ingreso: <asp:TextBox id="txtDocumentoIngreso" runat="server" />
    Documento de referencia: <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    Lote interno: <asp:TextBox id="txtLoteInterno" runat="server" />
    Cantidad: <asp:TextBox id="txtCantidad" runat="server" />
    Nivel de impresión: <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    Observación: <asp:TextBox id="txtObservacion" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" ShowFooter="True" AutoGenerateColumns="False" AllowSorting="True">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="Pallet" SortExpression="IDConjunto" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre producto" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicación" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="Estado de calidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="Lote interno" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="Documento de ingreso" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="Cajas por pallet" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="Unidades por caja" />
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
    <input type="submit" value="Dividir" id="cmdDividir" runat="server" />
    <input type="button" value="Observación" id="cmdObservacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Texto.aspx?campoID=txtObservacion&amp;campoDesc=' + encodeURIComponent(document.Form1.txtObservacion.value), 'Texto', 'width=500,height=400')" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
