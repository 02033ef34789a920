<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_IngresoUbicacionRecepcionPartida" %>
<html>
<head><title>Ingreso de producto a una ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtSolicitaEstadoCalidad" runat="server" />
    <asp:TextBox id="txtSolicitaTipoContenedor" runat="server" />
    <asp:TextBox id="txtSolicitaArmado" runat="server" />
    <asp:TextBox id="txtSolicitaLoteFabricante" runat="server" />
    <asp:TextBox id="txtSolicitaLoteProveedor" runat="server" />
    <asp:TextBox id="txtSolicitaFacturaOriginal" runat="server" />
    <asp:TextBox id="txtSolicitaFechaCaducidad" runat="server" />
    <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" />
    <asp:TextBox id="txtSolicitaObservacion" runat="server" />
    <asp:TextBox id="txtPesarProducto" runat="server" />
    Producto <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <asp:TextBox id="txtPesar" runat="server" />
    <asp:Label id="lblEstadoCalidad" runat="server" Text="Estado de calidad" />
    <asp:DropDownList id="ddlEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:Label id="lblTipoContenedor" runat="server" Text="Tipo de contenedor" />
    <asp:DropDownList id="ddlTipoContenedor" runat="server" />
    <asp:Label id="lblArmado" runat="server" Text="Armado" />
    <asp:DropDownList id="ddlArmado" runat="server" />
    <asp:TextBox id="txtIDArmado" runat="server" />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:Label id="lblFacturaOriginal" runat="server" Text="Factura original" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" Text="Partida original" />
    <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha de caducidad" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObservacion" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="window.close()" />
    Cantidad detalle <asp:TextBox id="txtCantidadDetalle" runat="server" />
    <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    Nivel de impresión <asp:TextBox id="txtIDNivelImpresionEtiqueta" runat="server" />
    <asp:TextBox id="txtSolicitaFechaFactura" runat="server" />
    <asp:TextBox id="txtFechaFactura" runat="server" />
    <asp:Label id="lblFechaFactura" runat="server" Text="Fecha de factura" />
    <asp:TextBox id="txtEsSupervisor" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtVerificacionConCajas" runat="server" />
    Unidades por caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Cajas por pallet <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidad <asp:TextBox id="txtUnidadProducto" runat="server" />
    <asp:TextBox id="txtFactorSalidaAlmacen" runat="server" />
    Clase de motivo de ajuste <asp:TextBox id="txtIDClaseMotivoAjuste" runat="server" />
    Motivo de ajuste <asp:TextBox id="txtIDMotivoAjuste" runat="server" />
    <asp:TextBox id="txtAplicaMotivoAjuste" runat="server" />
    <asp:CheckBox id="ChkAgrupar" runat="server" AutoPostBack="True" Text="Agrupar" />
    <asp:CheckBox id="ChkInterfazar" runat="server" Text="Interfazar" />
    <asp:TextBox id="txtValidaMes" runat="server" />
</form>
</body>
</html>
