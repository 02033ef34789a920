<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoCitaTransporte" %>
<html>
<head><title>Monitoreo de citas de transporte</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" AutoPostBack="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    General <asp:TextBox id="txtGeneral" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeGeneral" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdGeneral" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporteDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoCita=0', 'Citas', 'width=900,height=600,scrollbars=yes')" />
    Programadas <asp:TextBox id="txtProgramadas" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeProgramadas" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdProgramada" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporteDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoCita=1', 'Citas', 'width=900,height=600,scrollbars=yes')" />
    Cumplidas a tiempo <asp:TextBox id="txtCumplidasATiempo" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeCumplidasATiempo" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCumplidaATiempo" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporteDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoCita=2', 'Citas', 'width=900,height=600,scrollbars=yes')" />
    Cumplidas tarde <asp:TextBox id="txtCumplidasTarde" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeCumplidasTarde" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCumplidaTarde" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporteDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoCita=3', 'Citas', 'width=900,height=600,scrollbars=yes')" />
    Incumplidas <asp:TextBox id="txtIncumplidas" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeIncumplidas" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdIncumplida" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporteDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoCita=4', 'Citas', 'width=900,height=600,scrollbars=yes')" />
    Canceladas <asp:TextBox id="txtCanceladas" runat="server" ReadOnly="True" /> <asp:TextBox id="txtPorcentajeCanceladas" runat="server" ReadOnly="True" />
    <input type="button" value="Ver" id="cmdCancelada" runat="server" onclick="window.open('/LORSANIX/Monitoreo/mon_MonitoreoCitaTransporteDet.aspx?IDBodega=' + encodeURIComponent(document.Form1.txtIDBodega.value) + '&amp;IDCompania=' + encodeURIComponent(document.Form1.txtIDCompania.value) + '&amp;IDEstadoCita=5', 'Citas', 'width=900,height=600,scrollbars=yes')" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
