<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioTransaccionDet" %>
<html>
<head><title>Detalle de la transacción</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTitulo" runat="server" /><br />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" /><br />
    Fecha y hora <asp:TextBox id="txtFechaHora" runat="server" /><br />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" /><br />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" /><br />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" /><br />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" /><br />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Detalle de ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" /><br />
    Documento de movimiento interno <asp:TextBox id="txtIDDocumentoMovimientoInterno" runat="server" /><br />
    Documento de salida <asp:TextBox id="txtIDDocumentoSalida" runat="server" />
    Detalle de salida <asp:TextBox id="txtIDDetalleSalida" runat="server" />
    Subdetalle de salida <asp:TextBox id="txtIDSubdetalleSalida" runat="server" /><br />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" /><br />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" /><br />
    Unidad de medida <asp:TextBox id="txtIDUnidadMedida" runat="server" />
    <asp:TextBox id="txtNombreUnidadMedida" runat="server" /><br />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    Capacidad <asp:TextBox id="txtCapacidad" runat="server" /><br />
    Nave <asp:TextBox id="txtIDNave" runat="server" />
    Área <asp:TextBox id="txtIDArea" runat="server" />
    Sector <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado <asp:TextBox id="txtIDLado" runat="server" />
    PosX <asp:TextBox id="txtPosX" runat="server" />
    PosY <asp:TextBox id="txtPosY" runat="server" />
    Posición <asp:TextBox id="txtPosicion" runat="server" /><br />
    Rol <asp:TextBox id="txtIDRol" runat="server" />
    <asp:TextBox id="txtNombreRol" runat="server" /><br />
    Equipo <asp:TextBox id="txtIDEquipo" runat="server" />
    <asp:TextBox id="txtNombreEquipo" runat="server" /><br />
    Lote interno <asp:TextBox id="txtLoteInterno" runat="server" />
    Lote fabricante <asp:TextBox id="txtLoteFabricante" runat="server" />
    Lote proveedor <asp:TextBox id="txtLoteProveedor" runat="server" /><br />
    Cajas por pallet <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidades por caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" /><br />
    Fecha de reanálisis <asp:TextBox id="txtFechaReanalisis" runat="server" />
    Fecha de caducidad <asp:TextBox id="txtFechaCaducidad" runat="server" /><br />
    Observación <asp:TextBox id="txtObservacion" runat="server" /><br />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" /><br />
    <asp:TextBox id="txtUrl" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
