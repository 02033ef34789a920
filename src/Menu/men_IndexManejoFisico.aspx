<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexManejoFisico" %>
<html>
<head><title>Manejo físico</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <asp:ImageButton id="Imagebutton1" runat="server" />
    <asp:ImageButton id="Imagebutton2" runat="server" />
    <asp:ImageButton id="Imagebutton3" runat="server" />
    <asp:ImageButton id="Imagebutton4" runat="server" />
    <asp:ImageButton id="Imagebutton5" runat="server" />
    <asp:ImageButton id="Imagebutton6" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Documentos/doc_DoctosEntrada.aspx">Documentos de entrada</a></li>
        <li><a href="/LORSANIX/Documentos/doc_DoctoEntRecibido.aspx">Documentos de entrada recibidos</a></li>
        <li><a href="/LORSANIX/Documentos/doc_CancelaDoctosEntrada.aspx">Cancelación de documentos de entrada</a></li>
        <li><a href="/LORSANIX/Documentos/doc_DoctoEntradaXDevolucion.aspx">Documento de entrada por devolución</a></li>
        <li><a href="/LORSANIX/Documentos/doc_AnalisisDoctoIngreso.aspx">Análisis de documento de ingreso</a></li>
        <li><a href="/LORSANIX/Documentos/doc_DoctosSalida.aspx">Documentos de salida</a></li>
        <li><a href="/LORSANIX/Documentos/doc_DoctoSalEmbarcado.aspx">Documentos de salida embarcados</a></li>
        <li><a href="/LORSANIX/Documentos/doc_SalidaPalletXDestino.aspx">Documento de salida de pallet/contenedor</a></li>
        <li><a href="/LORSANIX/Documentos/doc_DoctoCruceAnden.aspx">Cruce de andén</a></li>
        <li><a href="/LORSANIX/Entradas/ent_DoctosEntradaEnAnden.aspx">Recepción de documentos en andén</a></li>
        <li><a href="/LORSANIX/Entradas/ent_DocumentoEntrada.aspx">Recepción ciega</a></li>
        <li><a href="/LORSANIX/Entradas/ent_DoctosEntEnAnden.aspx">Documentos en andén</a></li>
        <li><a href="/LORSANIX/Entradas/ent_CreaIngresoDetEnAnden.aspx">Preingreso</a></li>
        <li><a href="/LORSANIX/Entradas/ent_AcuseRecibo.aspx">Acuse de recibo</a></li>
        <li><a href="/LORSANIX/Entradas/ent_ReimpresionAcuseRecibo.aspx">Reimpresión de acuses de recibo</a></li>
        <li><a href="/LORSANIX/Entradas/ent_ImpresionCargoRuta.aspx">Impresión de cargo de ruta</a></li>
        <li><a href="/LORSANIX/Entradas/ent_AsignacionUbicacion.aspx">Asignación de ubicación</a></li>
        <li><a href="/LORSANIX/Entradas/ent_IngresoUbicacion.aspx">Ingreso de producto a una ubicación</a></li>
        <li><a href="/LORSANIX/Entradas/ent_PesoProducto.aspx">Peso de productos</a></li>
        <li><a href="/LORSANIX/Entradas/ent_ReimpresionConjunto.aspx">Reimpresión de etiquetas de pallet</a></li>
        <li><a href="/LORSANIX/Entradas/ent_EtiquetaEmpaqueEdicion.aspx">Edición de etiquetas de empaque</a></li>
        <li><a href="/LORSANIX/Entradas/ent_VerificacionProducto.aspx">Verificación de producto</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_Ajustes.aspx">Ajustes por pallet</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_AjustesBloque.aspx">Ajustes por bloque</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_AjustesProducto.aspx">Ajustes por producto</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_ControlCalidad.aspx">Control de calidad</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_CambioCalidad.aspx">Cambios de calidad</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_Traspasos.aspx">Traspasos</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_TraspasosAutomaticos.aspx">Traspasos automáticos</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_TraspasoAutomaticoProducto.aspx">Traspaso automático por producto</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_DivisionConjunto.aspx">División de pallet</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_ModificaArmado.aspx">Modificación de armado</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_ModificaConjunto.aspx">Modificación de pallet</a></li>
        <li><a href="/LORSANIX/MovimientoInterno/mi_Reabasto.aspx">Tareas de reabasto</a></li>
        <li><a href="/LORSANIX/Contenedor/con_AsociaContenedor.aspx">Asociar pallets a contenedor</a></li>
        <li><a href="/LORSANIX/Contenedor/con_DesasociaContenedor.aspx">Desasociar pallets de contenedor</a></li>
        <li><a href="/LORSANIX/Contenedor/con_TraspasoContenedor.aspx">Traspaso de contenedor</a></li>
        <li><a href="/LORSANIX/Contenedor/con_AsignacionUbicacion.aspx">Asignación de ubicación de contenedores</a></li>
        <li><a href="/LORSANIX/Contenedor/con_ConfirmacionUbicacion.aspx">Confirmación de ubicación de contenedores</a></li>
        <li><a href="/LORSANIX/Contenedor/con_EtiquetaContenedor.aspx">Etiquetas de contenedor</a></li>
        <li><a href="/LORSANIX/Contenedor/con_ReimpresionContenedor.aspx">Reimpresión de etiquetas de contenedor</a></li>
        <li><a href="/LORSANIX/Contenedor/con_Conjunto.aspx">Consulta de contenido de contenedores</a></li>
        <li><a href="/LORSANIX/Inventario/inv_InicioInventarioCiclico.aspx">Inicio de inventario cíclico</a></li>
        <li><a href="/LORSANIX/Inventario/inv_CierreInventarioCiclico.aspx">Cierre de inventario cíclico</a></li>
        <li><a href="/LORSANIX/Inventario/inv_MonitoreoInventario.aspx">Monitoreo de inventario</a></li>
        <li><a href="/LORSANIX/Inventario/inv_InventarioCiclicoHist.aspx">Histórico de inventario cíclico</a></li>
        <li><a href="/LORSANIX/Inventario/inv_InicioInventarioInicial.aspx">Inventario inicial</a></li>
        <li><a href="/LORSANIX/Inventario/inv_InventarioBodega.aspx">Existencias por bodega y producto</a></li>
        <li><a href="/LORSANIX/Inventario/inv_ExistenciaProdEdoCal.aspx">Existencias por producto y estado de calidad</a></li>
        <li><a href="/LORSANIX/Inventario/inv_PorFechaIngreso.aspx">Existencias por fecha de ingreso</a></li>
        <li><a href="/LORSANIX/Reportes/Rep_InventarioMecalux.aspx">Inventario Mecalux</a></li>
        <li><a href="/LORSANIX/WebServices/Proyectos/Rep_InventarioSugerido.aspx">Inventario sugerido</a></li>
        <li><a href="/LORSANIX/Salidas/sld_Embarques.aspx">Armado de embarques</a></li>
        <li><a href="/LORSANIX/Salidas/asg_AsignacionExistencia.aspx">Asignación de existencias</a></li>
        <li><a href="/LORSANIX/Salidas/asg_AsignacionLote.aspx">Asignación de lote</a></li>
        <li><a href="/LORSANIX/Salidas/asg_DesAsignacionExistencia.aspx">Desasignación de existencias</a></li>
        <li><a href="/LORSANIX/Salidas/asg_DesAsignacionLote.aspx">Desasignación de lote</a></li>
        <li><a href="/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx">Liberación de embarques</a></li>
        <li><a href="/LORSANIX/Salidas/emb_ListaSurtido.aspx">Lista de surtido</a></li>
        <li><a href="/LORSANIX/Salidas/emb_SurtidoPorAnden.aspx">Surtido pendiente por andén</a></li>
        <li><a href="/LORSANIX/Salidas/emb_SurtidoPorEstacion.aspx">Surtido pendiente por estación</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoEmbarques.aspx">Surtido de embarques por documento</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoEmbarquesLS.aspx">Surtido de embarques por lista de surtido</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoDocumentoSalida.aspx">Surtido de documento de salida</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoProductoSeleccionado.aspx">Surtido de producto seleccionado</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CierreEmbarques.aspx">Cierre de embarques</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CierraEmbarqueRemision.aspx">Cierre de embarques de remisión</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CierreSurtidoPorTraspaso.aspx">Cierre de surtido por traspaso</a></li>
        <li><a href="/LORSANIX/Inventario/inv_CierreInventarioInicial.aspx">Cierre de inventario inicial</a></li>
        <li><a href="/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx">Guía de embarque por conjunto</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoContenedor.aspx">Surtido de contenedores</a></li>
        <li><a href="/LORSANIX/Salidas/sld_EtiquetaSalida.aspx">Etiquetas de salida</a></li>
        <li><a href="/LORSANIX/Salidas/sld_EtiquetaCargaCamion.aspx">Etiquetas de carga de camión</a></li>
        <li><a href="/LORSANIX/Salidas/sld_EtiquetaEmpaque.aspx">Etiquetas de empaque</a></li>
        <li><a href="/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque.aspx">Etiquetas maestras por embarque</a></li>
        <li><a href="/LORSANIX/Salidas/sld_RegistraFaltanteCargaCamion.aspx">Registro de faltantes de carga de camión</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CargaEmbarque.aspx">Carga de embarque por destino</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CalificaDocumentoSalida.aspx">Calificación de documentos de salida</a></li>
        <li><a href="/LORSANIX/Salidas/transp_Embarque.aspx">Reporte de embarques</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx">Empaque por contenedor</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueBascula.aspx">Empaque con báscula</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueSurtido.aspx">Empaque de surtido</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueListoCierre.aspx">Empaque listo para cierre</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ImpresionEmpaque.aspx">Impresión de empaque</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ImpresionEmpaqueDetalle.aspx">Impresión de etiqueta de empaque detalle</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ImpresionEmpXContenedor.aspx">Impresión de empaque por contenedor</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ReimprimirEtiquetaEmpaqueXContenedor.aspx">Reimpresión de etiquetas de empaque</a></li>
        <li><a href="/LORSANIX/Empaque/ImpresionEtiquetaEnvioPDF.aspx">Etiqueta de envío</a></li>
        <li><a href="/LORSANIX/Kardex/kar_GeneraKardex.aspx">Genera kardex</a></li>
        <li><a href="/LORSANIX/Kardex/kar_FechaKardex.aspx">Consulta kardex</a></li>
        <li><a href="/LORSANIX/Kardex/kar_FechaAutoKardex.aspx">Kardex automático</a></li>
    </ul>
</form>
</body>
</html>
