<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionBodegaCompania_ABC" %>
<html>
<head><title>Configuración de bodega compañía</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionBodegaCompania.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionBodegaCompania.aspx'" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Inventario inicial aun conteo <asp:DropDownList id="ddlInventarioInicialAUnConteo" runat="server" />
    Cancelar docto en cierre embarque <asp:DropDownList id="ddlCancelarDoctoEnCierreEmbarque" runat="server" />
    Días vigencia documento <asp:TextBox id="txtDiasVigenciaDocumento" runat="server" />
    Aplica modulo citas <asp:DropDownList id="ddlAplicaModuloCitas" runat="server" />
    Producto conversion tipo ingreso <asp:DropDownList id="ddlProductoConversionTipoIngreso" runat="server" />
    Aplica modulo patios <asp:DropDownList id="ddlAplicaModuloPatios" runat="server" />
    Surte cj pza de almacen gral <asp:DropDownList id="ddlSurteCjPzaDeAlmacenGral" runat="server" />
    Nombre tipo salida <asp:TextBox id="txtNombreTipoSalida" runat="server" ReadOnly="True" />
    <input type="button" value="Tipo salida" id="cmdTipoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida')" />
    Surtido seleccion <asp:TextBox id="txtIDSurtidoSeleccion" runat="server" />
    Cancela documentos vencidos <asp:DropDownList id="ddlCancelaDocumentosVencidos" runat="server" />
    Empaque <asp:DropDownList id="ddlEmpaque" runat="server" />
    Etiqueta empaque <asp:TextBox id="txtIDEtiquetaEmpaque" runat="server" />
    Nombre etiqueta <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    Etiqueta empaque reimpresion <asp:TextBox id="txtIDEtiquetaEmpaqueReimpresion" runat="server" />
    Nombre etiqueta reimpresion <asp:TextBox id="txtNombreEtiquetaReimpresion" runat="server" ReadOnly="True" />
    Genera docto alternativo sal <asp:DropDownList id="ddlGeneraDoctoAlternativoSal" runat="server" />
    Cambia ubicación tarea <asp:DropDownList id="ddlCambiaUbicacionTarea" runat="server" />
    Cambia ubicación tarea producto <asp:DropDownList id="ddlCambiaUbicacionTareaProducto" runat="server" />
    Lote asigna existencia <asp:DropDownList id="ddlLoteAsignaExistencia" runat="server" />
    Capacidad ubicación <asp:DropDownList id="ddlCapacidadUbicacion" runat="server" />
    Estado calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Devolucion multiple destino <asp:DropDownList id="ddlDevolucionMultipleDestino" runat="server" />
    Solicita peso volumen <asp:DropDownList id="ddlSolicitaPesoVolumen" runat="server" />
    Capacidad xpieza ubicación <asp:DropDownList id="ddlCapacidadXPiezaUbicacion" runat="server" />
    Picking dinamico <asp:DropDownList id="ddlPickingDinamico" runat="server" />
    Picking dinamico sector <asp:TextBox id="txtPickingDinamicoSector" runat="server" />
    Relacion detalle conjunto <asp:DropDownList id="ddlRelacionDetalleConjunto" runat="server" />
    Carga parcial <asp:DropDownList id="ddlCargaParcial" runat="server" />
    Ubicación virtual <asp:TextBox id="txtUbicacionVirtual" runat="server" />
    Captura documento ingreso <asp:DropDownList id="ddlCapturaDocumentoIngreso" runat="server" />
    Tipo impresión <asp:TextBox id="txtIDTipoImpresion" runat="server" />
    Nombre tipo impresión <asp:TextBox id="txtNombreTipoImpresion" runat="server" ReadOnly="True" />
    <input type="button" value="Tipo impresión" id="cmdIDTipoImpresion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoImpresion')" />
    Reabasto automatico1a1 <asp:DropDownList id="ddlReabastoAutomatico1a1" runat="server" />
</form>
</body>
</html>
