<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_CierreInventarioCiclicoDetRecepcionPartida" %>
<html>
<head><title>Ajuste del inventario cíclico del producto en la ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Tipo de ingreso: <asp:TextBox id="txtIDTipoIngreso" runat="server" /><br />
    Origen: <asp:TextBox id="txtIDOrigen" runat="server" /><br />
    Producto: <asp:TextBox id="txtProductoID" runat="server" /> <asp:TextBox id="txtProductoDesc" runat="server" /><br />
    Cantidad: <asp:TextBox id="txtCantidad" runat="server" /><br />
    Cantidad del detalle: <asp:TextBox id="txtCantidadDetalle" runat="server" /><br />
    Tipo de acción: <asp:TextBox id="txtTipoAccion" runat="server" /><br />
    <asp:Label id="lblEstadoCalidad" runat="server" Text="Estado de calidad:" />
    <asp:DropDownList id="ddlEstadoCalidad" runat="server" onchange="document.Form1.txtIDEstadoCalidad.value = this.value" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" /><br />
    <asp:Label id="lblTipoContenedor" runat="server" Text="Tipo de contenedor:" />
    <asp:DropDownList id="ddlTipoContenedor" runat="server" onchange="document.Form1.txtIDTipoContenedor.value = this.value" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" /><br />
    <asp:Label id="lblArmado" runat="server" Text="Armado:" />
    <asp:DropDownList id="ddlArmado" runat="server" onchange="document.Form1.txtIDArmado.value = this.value" />
    <asp:TextBox id="txtIDArmado" runat="server" /><br />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante:" /> <asp:TextBox id="txtLoteFabricante" runat="server" /><br />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor:" /> <asp:TextBox id="txtLoteProveedor" runat="server" /><br />
    <asp:Label id="lblFacturaOriginal" runat="server" Text="Factura original:" /> <asp:TextBox id="txtFacturaOriginal" runat="server" /><br />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" Text="Número de partida original:" /> <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" /><br />
    <asp:Label id="lblFechaFactura" runat="server" Text="Fecha de factura:" /> <asp:TextBox id="txtFechaFactura" runat="server" /><br />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha de caducidad:" /> <asp:TextBox id="txtFechaCaducidad" runat="server" /><br />
    <asp:Label id="lblObservacion" runat="server" Text="Observación:" /> <asp:TextBox id="txtObservacion" runat="server" /><br />
    Nivel de impresión: <asp:DropDownList id="ddlNivelImpresion" runat="server" /> <asp:TextBox id="txtIDNivelImpresionEtiqueta" runat="server" /><br />
    Pesar: <asp:TextBox id="txtPesar" runat="server" />
    Pesar producto: <asp:TextBox id="txtPesarProducto" runat="server" /><br />
    Es supervisor: <asp:TextBox id="txtEsSupervisor" runat="server" /><br />
    Solicita estado de calidad: <asp:TextBox id="txtSolicitaEstadoCalidad" runat="server" />
    Solicita tipo de contenedor: <asp:TextBox id="txtSolicitaTipoContenedor" runat="server" />
    Solicita armado: <asp:TextBox id="txtSolicitaArmado" runat="server" />
    Solicita lote fabricante: <asp:TextBox id="txtSolicitaLoteFabricante" runat="server" />
    Solicita lote proveedor: <asp:TextBox id="txtSolicitaLoteProveedor" runat="server" />
    Solicita factura original: <asp:TextBox id="txtSolicitaFacturaOriginal" runat="server" />
    Solicita fecha de factura: <asp:TextBox id="txtSolicitaFechaFactura" runat="server" />
    Solicita fecha de caducidad: <asp:TextBox id="txtSolicitaFechaCaducidad" runat="server" />
    Solicita observación: <asp:TextBox id="txtSolicitaObservacion" runat="server" />
    Porcentaje de recibo adicional: <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
</form>
</body>
</html>
