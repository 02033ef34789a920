<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoGeneralTareas" %>
<html>
<head><title>Monitoreo de tareas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    Carga <asp:TextBox id="txtCarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=0', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes de carga <asp:TextBox id="txtAndenesCarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesCarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=1', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Descarga <asp:TextBox id="txtDescarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdDescarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=2', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes de descarga <asp:TextBox id="txtAndenesDescarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesDescarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=3', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tarimas por verificar <asp:TextBox id="txtConjuntosPorVerificar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdConjuntoPorVerificar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=4', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes por verificar <asp:TextBox id="txtAndenesPorVerificar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesPorVerificar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=5', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tarimas por ubicar <asp:TextBox id="txtConjuntosPorUbicar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdConjuntosPorUbicar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=6', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes por ubicar <asp:TextBox id="txtAndenesPorUbicar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesPorUbicar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=7', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tarimas por confirmar <asp:TextBox id="txtConjuntosPorConfirmar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdConjuntosPorConfirmar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=8', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Ubicaciones por confirmar <asp:TextBox id="txtUbicacionesPorConfirmar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdUbicacionesPorConfirmar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=9', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tarimas por subir <asp:TextBox id="txtConjuntosPorSubir" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdConjuntosPorSubir" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=10', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Ubicaciones por subir <asp:TextBox id="txtUbicacionesPorSubir" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdUbicacionesPorSubir" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=11', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tareas por surtir <asp:TextBox id="txtTareasPorSurtir" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdTareasPorSurtir" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=12', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes por surtir <asp:TextBox id="txtAndenesPorSurtir" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesPorSurtir" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=13', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tareas en proceso de surtido <asp:TextBox id="txtTareasProcesoSurtido" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdTareasProcesoSurtido" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=14', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes en proceso de surtido <asp:TextBox id="txtAndenesProcesoSurtido" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesProcesoSurtido" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=15', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tarimas por cargar <asp:TextBox id="txtConjuntosPorCargar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdConjuntosPorCargar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=16', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes por cargar <asp:TextBox id="txtAndenesPorCargar" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesPorCargar" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=17', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tarimas cargadas <asp:TextBox id="txtConjuntosCargados" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdConjuntosCargados" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=18', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Andenes cargados <asp:TextBox id="txtAndenesCargados" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdAndenesCargados" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=19', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tareas por reabastecer <asp:TextBox id="txtTareasPorReabastecer" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdTareasPorReabastecer" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=20', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Ubicaciones por reabastecer <asp:TextBox id="txtUbicacionesPorReabastecer" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdUbicacionesPorReabastecer" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=21', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Tareas en proceso de reabasto <asp:TextBox id="txtTareasProcesoReabasto" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdTareasProcesoReabasto" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=22', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    Ubicaciones en proceso de reabasto <asp:TextBox id="txtUbicacionesProcesoReabasto" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdUbicacionesProcesoReabasto" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoGeneralTareasDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;Tipo=23', 'Tareas', 'width=900,height=600,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
