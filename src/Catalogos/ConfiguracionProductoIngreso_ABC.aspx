<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionProductoIngreso_ABC" %>
<html>
<head><title>Configuración de ingreso de producto</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre producto <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Estado calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Nombre estado calidad <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Tipo contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    Nombre tipo contenedor <asp:TextBox id="txtNombreTipoContenedor" runat="server" ReadOnly="True" />
    Nivel impresión <asp:TextBox id="txtIDNivelImpresion" runat="server" />
    Nombre nivel impresión <asp:TextBox id="txtNombreNivelImpresion" runat="server" ReadOnly="True" />
    Condicion ingreso <asp:TextBox id="txtIDCondicionIngreso" runat="server" />
    Nombre condicion ingreso <asp:TextBox id="txtNombreCondicionIngreso" runat="server" ReadOnly="True" />
    Etiqueta <asp:TextBox id="txtIDEtiqueta" runat="server" />
    Nombre etiqueta <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    Aplica modulo citas <asp:DropDownList id="ddlAplicaModuloCitas" runat="server" />
    Aplica modulo patios <asp:DropDownList id="ddlAplicaModuloPatios" runat="server" />
    Captura docto en linea <asp:DropDownList id="ddlCapturaDoctoEnLinea" runat="server" />
    Tomar iddocto original <asp:DropDownList id="ddlTomarIDDoctoOriginal" runat="server" />
    Porcentaje recibo adicional <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" />
    Genera conjunto en aduana <asp:DropDownList id="ddlGeneraConjuntoEnAduana" runat="server" />
    Solicita estado calidad <asp:DropDownList id="ddlSolicitaEstadoCalidad" runat="server" />
    Solicita tipo contenedor <asp:DropDownList id="ddlSolicitaTipoContenedor" runat="server" />
    Solicita armado <asp:DropDownList id="ddlSolicitaArmado" runat="server" />
    Solicita lote fabricante <asp:DropDownList id="ddlSolicitaLoteFabricante" runat="server" />
    Solicita lote proveedor <asp:DropDownList id="ddlSolicitaLoteProveedor" runat="server" />
    Solicita factura original <asp:DropDownList id="ddlSolicitaFacturaOriginal" runat="server" />
    Solicita fecha caducidad <asp:DropDownList id="ddlSolicitaFechaCaducidad" runat="server" />
    Solicita observacion <asp:DropDownList id="ddlSolicitaObservacion" runat="server" />
    Mostrar datos verificacion <asp:DropDownList id="ddlMostrarDatosVerificacion" runat="server" />
    Verificacion automatica <asp:DropDownList id="ddlVerificacionAutomatica" runat="server" />
    Verifica estado calidad <asp:DropDownList id="ddlVerificaEstadoCalidad" runat="server" />
    Verifica lote fabricante <asp:DropDownList id="ddlVerificaLoteFabricante" runat="server" />
    Verifica lote proveedor <asp:DropDownList id="ddlVerificaLoteProveedor" runat="server" />
    Verifica lote interno <asp:DropDownList id="ddlVerificaLoteInterno" runat="server" />
    Verifica armado <asp:DropDownList id="ddlVerificaArmado" runat="server" />
    Verifica producto <asp:DropDownList id="ddlVerificaProducto" runat="server" />
    Verifica fecha caducidad <asp:DropDownList id="ddlVerificaFechaCaducidad" runat="server" />
    Ubicación automatica <asp:DropDownList id="ddlUbicacionAutomatica" runat="server" />
    Pesar producto <asp:DropDownList id="ddlPesarProducto" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <input type="button" value="Estado calidad" id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoCalidad')" />
    <input type="button" value="Tipo contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor')" />
    <input type="button" value="Nivel impresión" id="cmdNivelImpresion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=NivelImpresionEtiqueta')" />
    <input type="button" value="Condicion ingreso" id="cmdCondicionIngreso" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=CondicionIngreso')" />
    <input type="button" value="Etiqueta" id="cmdEtiqueta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Etiqueta')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionProductoIngreso.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionProductoIngreso.aspx'" />
    <input type="button" value="Tipo ingreso" id="cmdTipoIngreso" runat="server" style="display:none" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx')" />
    Confirmacion automatica <asp:DropDownList id="ddlConfirmacionAutomatica" runat="server" />
    Solicita fecha factura <asp:DropDownList id="ddlSolicitaFechaFactura" runat="server" />
    Distribucion ingreso <asp:DropDownList id="ddlDistribucionIngreso" runat="server" />
    Nuevo lote armado completo <asp:DropDownList id="ddlNuevoLoteArmadoCompleto" runat="server" />
    Nuevo lote armado incompleto <asp:DropDownList id="ddlNuevoLoteArmadoIncompleto" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label4" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    <asp:Label id="Label7" runat="server" />
    <asp:Label id="Label8" runat="server" />
    Días caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    Aplica preverificacion <asp:DropDownList id="ddlAplicaPreverificacion" runat="server" />
    Ingreso con pesos <asp:DropDownList id="ddlIngresoConPesos" runat="server" />
    Verificacion con cajas <asp:DropDownList id="ddlVerificacionConCajas" runat="server" />
</form>
</body>
</html>
