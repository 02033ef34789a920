<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_MonitoreoCita" %>
<html>
<head><title>Monitoreo de citas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" />
    <input type="button" value="Tipo de recepción" id="cmdTipoRecepcion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoRecepcion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" ReadOnly="True" />
    Origen <asp:TextBox id="txtOrigenID" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtOrigenDesc" runat="server" ReadOnly="True" />
    Fecha inicio <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicio', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha final" id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    Cita <asp:TextBox id="txtIDCitaTransporte" runat="server" ReadOnly="True" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Aplicar" id="cmdAplicar" runat="server" style="display:none" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Cita/cit_TipoRecepcion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="Programadas" HeaderText="Programadas" />
            <asp:BoundColumn DataField="Cumplidas" HeaderText="Cumplidas" />
            <asp:BoundColumn DataField="CumplidasTarde" HeaderText="CumplidasTarde" />
            <asp:BoundColumn DataField="Incumplidas" HeaderText="Incumplidas" />
            <asp:BoundColumn DataField="Canceladas" HeaderText="Canceladas" />
            <asp:BoundColumn DataField="TotalCitas" HeaderText="TotalCitas" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkPaginacion2" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos2" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDCitaTransporte" HeaderText="IDCitaTransporte" />
            <asp:BoundColumn DataField="IDEstadoCita" HeaderText="IDEstadoCita" />
            <asp:BoundColumn DataField="EstadoCita" HeaderText="EstadoCita" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" />
            <asp:BoundColumn DataField="IDPeriodoCita" HeaderText="IDPeriodoCita" />
            <asp:BoundColumn DataField="FechaHoraInicio" HeaderText="FechaHoraInicio" />
            <asp:BoundColumn DataField="FechaHoraFin" HeaderText="FechaHoraFin" />
            <asp:BoundColumn DataField="DI" HeaderText="DI" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkPaginacion3" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos3" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDEstadoIngreso" HeaderText="IDEstadoIngreso" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblSort1" runat="server" Visible="False" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
</form>
</body>
</html>
