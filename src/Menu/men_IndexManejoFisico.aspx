<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexManejoFisico" %>
<html>
<head><title>men_IndexManejoFisico</title></head>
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
        <li><a href="/LORSANIX/Entradas/ent_DoctosEntradaEnAnden.aspx">Dock receiving of inbound documents</a></li>
        <li><a href="/LORSANIX/Entradas/ent_DocumentoEntrada.aspx">Blind receipt</a></li>
        <li><a href="/LORSANIX/Entradas/ent_DoctosEntEnAnden.aspx">Documents in a dock reception</a></li>
        <li><a href="/LORSANIX/Entradas/ent_CreaIngresoDetEnAnden.aspx">Pre-receipt</a></li>
        <li><a href="/LORSANIX/Entradas/ent_AcuseRecibo.aspx">Receipt acknowledgement</a></li>
        <li><a href="/LORSANIX/Entradas/ent_ReimpresionAcuseRecibo.aspx">Reprint receipt acknowledgements</a></li>
        <li><a href="/LORSANIX/Entradas/ent_ImpresionCargoRuta.aspx">Route charge sheet</a></li>
        <li><a href="/LORSANIX/Entradas/ent_AsignacionUbicacion.aspx">Put-away on the web</a></li>
        <li><a href="/LORSANIX/Entradas/ent_IngresoUbicacion.aspx">Direct stock entry into a location</a></li>
        <li><a href="/LORSANIX/Entradas/ent_PesoProducto.aspx">Product weighing</a></li>
        <li><a href="/LORSANIX/Entradas/ent_ReimpresionConjunto.aspx">Reprint pallet labels</a></li>
        <li><a href="/LORSANIX/Entradas/ent_EtiquetaEmpaqueEdicion.aspx">Packing-label box numbers</a></li>
        <li><a href="/LORSANIX/Entradas/ent_VerificacionProducto.aspx">Verification of received pallets on the web</a></li>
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
        <li><a href="/LORSANIX/Salidas/sld_Embarques.aspx">Shipment building</a></li>
        <li><a href="/LORSANIX/Salidas/asg_AsignacionExistencia.aspx">Stock assignment to outbound documents</a></li>
        <li><a href="/LORSANIX/Salidas/sld_LiberacionEmbarques.aspx">Release shipments for picking</a></li>
        <li><a href="/LORSANIX/Salidas/emb_ListaSurtido.aspx">Pick-list views</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoEmbarques.aspx">Register picking on the web</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoDocumentoSalida.aspx">Pick an outbound document directly</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoProductoSeleccionado.aspx">Pick selected products of an outbound document with chosen equipment.</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CierreEmbarques.aspx">Close shipments</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CierreSurtidoRemisionII.aspx">Close remission shipments</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CierreSurtidoPorTraspaso.aspx">Close picking by transfer</a></li>
        <li><a href="/LORSANIX/Salidas/sld_ReporteGuiaEmbarqueXConjunto.aspx">Guía de embarque por conjunto</a></li>
        <li><a href="/LORSANIX/Salidas/sld_SurtidoContenedor.aspx">Surtido de contenedores</a></li>
        <li><a href="/LORSANIX/Salidas/sld_EtiquetaSalida.aspx">Etiquetas de salida</a></li>
        <li><a href="/LORSANIX/Salidas/sld_EtiquetaCargaCamion.aspx">Etiquetas de carga de camión</a></li>
        <li><a href="/LORSANIX/Salidas/sld_EtiquetaEmpaque.aspx">Etiquetas de empaque</a></li>
        <li><a href="/LORSANIX/Salidas/sld_ImpresionEtqtaMtraEmbarque.aspx">Etiquetas maestras por embarque</a></li>
        <li><a href="/LORSANIX/Salidas/sld_RegistraFaltanteCargaCamion.aspx">Truck-loading shortages</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CargaEmbarque.aspx">Loading queue by destination</a></li>
        <li><a href="/LORSANIX/Salidas/sld_CalificaDocumentoSalida.aspx">Outbound document priority</a></li>
        <li><a href="/LORSANIX/Salidas/transp_Embarque.aspx">Shipment report</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueXcontenedor2.aspx">Packing station by container / master label</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueBascula.aspx">Packing with a scale</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueSurtido.aspx">Pack picked goods of an outbound document and print their packing labels.</a></li>
        <li><a href="/LORSANIX/Empaque/emp_EmpaqueListoCierre.aspx">Mark packed orders ready for closing.</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ImpresionEmpaque.aspx">Print packing labels and packing lists</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ImpresionEmpXContenedor.aspx">Packing list by container</a></li>
        <li><a href="/LORSANIX/Empaque/emp_ReimprimirEtiquetaEmpaqueXContenedor.aspx">Reprint packing labels of packed boxes as one ZPL job on a chosen printer.</a></li>
        <li><a href="/LORSANIX/Empaque/ImpresionEtiquetaEnvioPDF.aspx">Show a carrier</a></li>
        <li><a href="/LORSANIX/Kardex/kar_GeneraKardex.aspx">Generate the stock ledger of a warehouse for a period.</a></li>
        <li><a href="/LORSANIX/Kardex/kar_FechaKardex.aspx">Stock ledger inquiry</a></li>
        <li><a href="/LORSANIX/Kardex/kar_FechaAutoKardex.aspx">Automatic stock ledger</a></li>
    </ul>
</form>
</body>
</html>
