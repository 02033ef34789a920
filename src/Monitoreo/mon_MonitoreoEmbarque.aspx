<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoEmbarque" %>
<html>
<head><title>Monitoreo de embarques</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    General <asp:TextBox id="txtGeneral" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeGeneral" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdGeneral" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=0', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Creados <asp:TextBox id="txtCreados" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeCreado" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCreado" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=1', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Programados <asp:TextBox id="txtProgramados" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeProgramado" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdProgramado" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=2', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Liberados <asp:TextBox id="txtLiberados" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeLiberado" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdLiberado" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=3', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Surtiendo <asp:TextBox id="txtSurtiendo" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeSurtiendo" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdSurtiendo" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=4&amp;IDEstadoSurtido=5', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Empacando <asp:TextBox id="txtEmpacando" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeEmpacando" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdEmpacando" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=5', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Surtiendo por cargar <asp:TextBox id="txtSurtiendoPorCarga" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeSurtiendoPorCarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdSurtiendoPorCarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=4&amp;IDEstadoSurtido=4&amp;IDEstadoCarga=1', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Surtiendo en proceso de carga <asp:TextBox id="txtSurtiendoEnProcesoCarga" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeSurtiendoEnProcesoCarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdSurtiendoEnProcesoCarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=4&amp;IDEstadoSurtido=4&amp;IDEstadoCarga=2', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Surtido por cargar <asp:TextBox id="txtSurtidoPorCarga" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeSurtidoPorCarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdSurtidoPorCarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=6&amp;IDEstadoSurtido=6&amp;IDEstadoCarga=1', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Surtido en proceso de carga <asp:TextBox id="txtSurtidoEnProcesoCarga" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeSurtidoEnProcesoCarga" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdPorcentajeSurtidoEnProcesoCarga" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=6&amp;IDEstadoSurtido=6&amp;IDEstadoCarga=2', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Surtido cargado listo para cierre <asp:TextBox id="txtSurtidoCargadoListoCierre" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeSurtidoCargadoListoCierre" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdSurtidoCargadoListoCierre" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=6&amp;IDEstadoSurtido=6&amp;IDEstadoCarga=3', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Cerrados <asp:TextBox id="txtCerrado" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeCerrado" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCerrado" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=7', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    En tránsito <asp:TextBox id="txtEnTransito" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeEnTransito" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdTransito" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=8', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Entrega confirmada <asp:TextBox id="txtEntregaConfirmada" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeEntregaConfirmado" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdEntregaConfirmada" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=9', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    Cancelados por devolución <asp:TextBox id="txtCanceladoPorDevolucion" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeCanceladoPorDevolucion" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCanceladoPorDevolucion" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoEmbarqueDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoEmbarque=10', 'Embarques', 'width=900,height=600,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
