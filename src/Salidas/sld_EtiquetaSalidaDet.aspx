<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_EtiquetaSalidaDet" %>
<html>
<head><title>Etiqueta de documento de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_EtiquetaSalida.aspx'" />
    Documento <asp:TextBox id="txtDocto" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEmbarque" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEstadoEmbarque" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" ReadOnly="True" />
    Tipo de salida <asp:TextBox id="txtTipoSalidaID" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" ReadOnly="True" />
    Embarque <asp:DropDownList id="ddlIDEmbarque" runat="server" AutoPostBack="True" />
    Detalle <asp:TextBox id="txtIDDetalleEmbarque" runat="server" ReadOnly="True" />
    Andén <asp:TextBox id="txtAndenID" runat="server" ReadOnly="True" />
    <input type="button" value="Andén" id="cmdAndenID" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.Form1.txtBodegaID.value, 'Anden', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtAndenDesc" runat="server" ReadOnly="True" />
    Orden de compra 1 <asp:TextBox id="txtOrdenCompra1" runat="server" />
    Orden de compra 2 <asp:TextBox id="txtOrdenCompra2" runat="server" />
    Orden de compra 3 <asp:TextBox id="txtOrdenCompra3" runat="server" />
    Factura <asp:TextBox id="txtFactura" runat="server" />
    Fecha <asp:TextBox id="txtFecha" runat="server" />
    Bultos <asp:TextBox id="txtBultos" runat="server" />
    Pallet <asp:TextBox id="txtPallet" runat="server" />
    Proveedor <asp:TextBox id="txtProveedor" runat="server" />
    Destino <asp:TextBox id="txtDestino" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="IDSubDetalleSalida" SortExpression="IDSubdetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_EtiquetaSalida.aspx'" />
</form>
</body>
</html>
