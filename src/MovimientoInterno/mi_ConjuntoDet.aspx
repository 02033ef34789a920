<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mi_ConjuntoDet" %>
<html>
<head><title>Detalle de pallet</title></head>
<body>
<form id="Form1" runat="server">
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" />
    Pallet: <asp:TextBox id="txtIDConjunto" runat="server" />
    Nombre tipo: <asp:TextBox id="txtNombreTipo" runat="server" />
    Observación: <asp:TextBox id="txtObservacion" runat="server" />
    Nota 1: <asp:TextBox id="txtNota1" runat="server" />
    Nota 2: <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Tipo de contenedor: <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    Documento de ingreso: <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Detalle de ingreso: <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    Estado de calidad: <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Nombre estado de calidad: <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    Contenedor: <asp:TextBox id="txtIDContenedor" runat="server" />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" />
    Regresar a: <asp:TextBox id="txtUrl" runat="server" />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" />
    Unidad de medida: <asp:TextBox id="txtIDUnidadMedida" runat="server" />
    Nombre unidad de medida: <asp:TextBox id="txtNombreUnidadMedida" runat="server" />
    Nave: <asp:TextBox id="txtIDNave" runat="server" />
    Área: <asp:TextBox id="txtIDArea" runat="server" />
    Sector: <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado: <asp:TextBox id="txtIDLado" runat="server" />
    Posición X: <asp:TextBox id="txtPosX" runat="server" />
    Posición Y: <asp:TextBox id="txtPosY" runat="server" />
    Posición: <asp:TextBox id="txtPosicion" runat="server" />
    Lote interno: <asp:TextBox id="txtLoteInterno" runat="server" />
    Lote fabricante: <asp:TextBox id="txtLoteFabricante" runat="server" />
    Lote proveedor: <asp:TextBox id="txtLoteProveedor" runat="server" />
    Factura original: <asp:TextBox id="txtFacturaOriginal" runat="server" />
    Recepción de transporte: <asp:TextBox id="txtIDRecepcionTransporte" runat="server" />
    Cajas por pallet: <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidades por caja: <asp:TextBox id="txtUnidadXCaja" runat="server" />
    Cantidad: <asp:TextBox id="txtCantidad" runat="server" />
    Fecha de reanálisis: <asp:TextBox id="txtFechaReanalisis" runat="server" />
    Fecha de caducidad: <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" />
    Pallet filtro: <asp:TextBox id="txtIDConjuntoFiltro" runat="server" />
    Nombre destino: <asp:TextBox id="txtNombreDestino" runat="server" />
    Destino: <asp:TextBox id="txtIDDestino" runat="server" />
    Pallet origen: <asp:TextBox id="txtConjuntoOrigen" runat="server" />
    Etiqueta maestra: <asp:TextBox id="txtEtiquetaMaestra" runat="server" />
    Fecha de fabricación: <asp:TextBox id="txtFechaFabricacion" runat="server" />
</form>
</body>
</html>
