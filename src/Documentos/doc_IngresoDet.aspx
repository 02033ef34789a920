<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_IngresoDet" %>
<html>
<head><title>Detalle del documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtDistribucionIngreso" runat="server" style="display:none" />
    <asp:TextBox id="txtBDHost" runat="server" style="display:none" />
    Detalle <asp:TextBox id="txtDetalleIngreso" runat="server" />
    Producto
    <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <input type="button" value="..." id="cmdProducto" runat="server" />
    Estado de ingreso <asp:TextBox id="txtEdoIngresoID" runat="server" />
    <asp:TextBox id="txtEdoIngresoDesc" runat="server" />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:Label id="lblFacturaOriginal" runat="server" Text="Factura original" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" Text="Número de partida original" />
    <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" />
    <asp:Label id="lblFechaFactura" runat="server" Text="Fecha de factura" />
    <asp:TextBox id="txtFechaFactura" runat="server" />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha de caducidad" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <asp:Label id="lblFechaFabricacion" runat="server" Text="Fecha de fabricación" />
    <asp:TextBox id="txtFechaFabricacion" runat="server" />
    Cantidad pedida <asp:TextBox id="txtCantidadPedida" runat="server" />
    Cantidad importada <asp:TextBox id="txtCantidadImportada" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    Cantidad aduana <asp:TextBox id="txtCantidadAduana" runat="server" />
    <asp:Label id="lblCosto" runat="server" Text="Costo" />
    <asp:TextBox id="txtCosto" runat="server" />
    <asp:Label id="lblCajaXConjunto" runat="server" Text="Cajas por conjunto" />
    <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:Label id="lblUnidadXCaja" runat="server" Text="Unidades por caja" />
    <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:Label id="lblMotivoAjuste" runat="server" Text="Motivo de ajuste" />
    <asp:DropDownList id="ddlIDMotivoAjuste" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="Nuevo" id="cmdNuevo" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" SortExpression="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="NombreEstadoIngreso" HeaderText="NombreEstadoIngreso" />
            <asp:BoundColumn DataField="CantidadImportada" HeaderText="CantidadImportada" SortExpression="CantidadImportada" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" SortExpression="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" SortExpression="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" SortExpression="CantidadAduana" />
            <asp:BoundColumn DataField="Observacion" HeaderText="Observacion" Visible="False" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Target="_blank" Text="Detalle" NavigateUrl='<%# "doc_IngresoDetDetalle.aspx?IDDocumentoIngreso=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&DetalleID=" + DataBinder.Eval(Container.DataItem, "IDDetalleIngreso") + "&Url=doc_IngresoDet.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Distribución">
                <ItemTemplate><asp:HyperLink id="lnkDistribucion" runat="server" Text="Distribución" NavigateUrl='<%# "doc_IngresoDistribucion.aspx?IDDocumentoIngreso=" + DataBinder.Eval(Container.DataItem, "IDDocumentoIngreso") + "&DetalleID=" + DataBinder.Eval(Container.DataItem, "IDDetalleIngreso") + "&Url=doc_IngresoDet.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtTotalCantidadImportada" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='doc_IngresoHea.aspx?IDDocumentoIngreso=' + document.Form1.txtDocto.value + '&IDBodega=' + document.Form1.txtBodegaID.value + '&IDCompania=' + document.Form1.txtCompaniaID.value + '&IDTipoIngreso=' + document.Form1.txtTipoIngresoID.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='doc_DoctosEntrada.aspx'" />
</form>
</body>
</html>
