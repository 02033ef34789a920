<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_IngresoDistribucion" %>
<html>
<head><title>Distribución de la partida del documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Detalle <asp:TextBox id="txtDetalleIngreso" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    Producto <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    Estado de ingreso <asp:TextBox id="txtEdoIngresoID" runat="server" />
    <asp:TextBox id="txtEdoIngresoDesc" runat="server" />
    Cantidad pedida <asp:TextBox id="txtCantidadPedida" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="..." id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    Bodega destino <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodegaDI" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" />
    Cantidad pedida de la distribución <asp:TextBox id="txtCantidadPedidaDI" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    Cantidad aduana <asp:TextBox id="txtCantidadAduana" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="Nuevo" id="cmdNuevo" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" SortExpression="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" SortExpression="LoteProveedor" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" SortExpression="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" SortExpression="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" SortExpression="CantidadAduana" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
