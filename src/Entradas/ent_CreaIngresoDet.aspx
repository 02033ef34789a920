<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_CreaIngresoDet" %>
<html>
<head><title>Captura de partidas recibidas</title></head>
<body>
<form id="Form1" runat="server">
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Bodega ID <asp:TextBox id="txtBodegaID" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compania ID <asp:TextBox id="txtCompaniaID" runat="server" />
    Compania desc <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo ingreso ID <asp:TextBox id="txtTipoIngresoID" runat="server" />
    Nombre tipo ingreso <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    Producto ID <asp:TextBox id="txtProductoID" runat="server" />
    Producto desc <asp:TextBox id="txtProductoDesc" runat="server" />
    Edo ingreso ID <asp:TextBox id="txtEdoIngresoID" runat="server" />
    Edo ingreso desc <asp:TextBox id="txtEdoIngresoDesc" runat="server" />
    Detalle ingreso <asp:TextBox id="txtDetalleIngreso" runat="server" />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:Label id="lblFacturaOriginal" runat="server" Text="Factura original" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" Text="Numero partida original" />
    <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" />
    <asp:Label id="lblCosto" runat="server" Text="Costo" />
    <asp:TextBox id="txtCosto" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observacion" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" SortExpression="IDDetalleIngreso" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" HeaderText="Seleccionar" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="Nuevo" id="cmdNuevo" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_DocumentoEntrada.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_DocumentoEntrada.aspx'" />
    <input type="submit" value="Recibe" id="cmdRecibe" runat="server" />
    Cantidad importada <asp:TextBox id="txtCantidadImportada" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    Cantidad aduana <asp:TextBox id="txtCantidadAduana" runat="server" />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha caducidad" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Cantidad pedida <asp:TextBox id="txtCantidadPedida" runat="server" />
    Url <asp:TextBox id="txtUrl" runat="server" />
    <asp:Label id="lblFechaFactura" runat="server" Text="Fecha factura" />
    <asp:TextBox id="txtFechaFactura" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
</form>
</body>
</html>
