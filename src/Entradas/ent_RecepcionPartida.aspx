<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_RecepcionPartida" %>
<html>
<head><title>Recepción de partida</title></head>
<body>
<form id="Form1" runat="server">
    Docto <asp:TextBox id="txtDocto" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <asp:TextBox id="txtCantidad" runat="server" />
    Producto ID <asp:TextBox id="txtProductoID" runat="server" />
    Producto desc <asp:TextBox id="txtProductoDesc" runat="server" />
    Detalle ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
    <asp:Label id="lblFacturaOriginal" runat="server" Text="Factura original" />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" Text="Numero partida original" />
    <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" />
    <asp:Label id="lblEstadoCalidad" runat="server" Text="Estado calidad" />
    <asp:Label id="lblTipoContenedor" runat="server" Text="Tipo contenedor" />
    <asp:DropDownList id="ddlEstadoCalidad" runat="server" AutoPostBack="True" />
    <asp:DropDownList id="ddlTipoContenedor" runat="server" AutoPostBack="True" />
    <asp:Label id="lblArmado" runat="server" Text="Armado" />
    <asp:DropDownList id="ddlArmado" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtIDArmado" runat="server" />
    Ubicacion automatica <asp:TextBox id="txtUbicacionAutomatica" runat="server" />
    Confirmacion automatica <asp:TextBox id="txtConfirmacionAutomatica" runat="server" />
    Verificacion automatica <asp:TextBox id="txtVerificacionAutomatica" runat="server" />
    Ubicacion <asp:TextBox id="txtIDUbicacion" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    Tipo ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    Nivel impresion etiqueta <asp:TextBox id="txtIDNivelImpresionEtiqueta" runat="server" />
    Bodega <asp:DropDownList id="ddlBodega" runat="server" AutoPostBack="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    Condicion ingreso <asp:TextBox id="txtIDCondicionIngreso" runat="server" />
    Solicita estado calidad <asp:TextBox id="txtSolicitaEstadoCalidad" runat="server" />
    Solicita tipo contenedor <asp:TextBox id="txtSolicitaTipoContenedor" runat="server" />
    Solicita armado <asp:TextBox id="txtSolicitaArmado" runat="server" />
    Solicita lote fabricante <asp:TextBox id="txtSolicitaLoteFabricante" runat="server" />
    Solicita lote proveedor <asp:TextBox id="txtSolicitaLoteProveedor" runat="server" />
    Solicita factura original <asp:TextBox id="txtSolicitaFacturaOriginal" runat="server" />
    Pesar <asp:TextBox id="txtPesar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=' + document.Form1.txtDocto.value" />
    Porcentaje recibo adicional <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" />
    Cantidad detalle <asp:TextBox id="txtCantidadDetalle" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha caducidad" />
    <asp:Label id="lblObservacion" runat="server" Text="Observacion" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Solicita fecha caducidad <asp:TextBox id="txtSolicitaFechaCaducidad" runat="server" />
    Solicita observacion <asp:TextBox id="txtSolicitaObservacion" runat="server" />
    Nivel impresion <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    Pesar producto <asp:TextBox id="txtPesarProducto" runat="server" />
    <asp:Label id="lblFechaFactura" runat="server" Text="Fecha factura" />
    <asp:TextBox id="txtFechaFactura" runat="server" />
    Solicita fecha factura <asp:TextBox id="txtSolicitaFechaFactura" runat="server" />
    Es supervisor <asp:TextBox id="txtEsSupervisor" runat="server" />
    Distribucion ingreso <asp:TextBox id="txtDistribucionIngreso" runat="server" />
    Dias caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    Verifica fecha caducidad <asp:TextBox id="txtVerificaFechaCaducidad" runat="server" />
    Textbox 1 <asp:TextBox id="Textbox1" runat="server" />
    Ingreso con pesos <asp:TextBox id="txtIngresoConPesos" runat="server" />
    <asp:Label id="lblCantidad" runat="server" Text="Cantidad" />
    Solicita un dato <asp:TextBox id="txtSolicitaUnDato" runat="server" />
    <asp:Label id="lblCajaXConjunto" runat="server" Text="Caja x conjunto" />
    <asp:Label id="lblUnidadXCaja" runat="server" Text="Unidad x caja" />
    <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Unidad producto <asp:TextBox id="txtUnidadProducto" runat="server" />
    Verificacion con cajas <asp:TextBox id="txtVerificacionConCajas" runat="server" />
    Factor ingreso almacen <asp:TextBox id="txtFactorIngresoAlmacen" runat="server" />
    Impresora <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
</form>
</body>
</html>
