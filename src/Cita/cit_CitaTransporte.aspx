<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_CitaTransporte" %>
<html>
<head><title>Citas de transporte</title></head>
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
    Estado de cita <asp:TextBox id="txtIDEstadoCita" runat="server" />
    <input type="button" value="Estado de cita" id="cmdEstadoCita" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoCita', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoCita" runat="server" ReadOnly="True" />
    Fecha de cita <asp:TextBox id="txtFechaCita" runat="server" />
    <input type="button" value="Fecha de cita" id="cmdFechaCita" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaCita', 'Calendario', 'width=400,height=300')" />
    Origen <asp:TextBox id="txtOrigenID" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtOrigenDesc" runat="server" ReadOnly="True" />
    Fecha inicio <asp:TextBox id="txtFechaInicio" runat="server" />
    <input type="button" value="Fecha inicio" id="cmdFechaInicio" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicio', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="Fecha final" id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Aplicar" id="cmdAplicar" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Cita/cit_TipoRecepcion.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDCitaTransporte" SortExpression="IDCitaTransporte">
                <ItemTemplate><asp:HyperLink id="lnkCita" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDCitaTransporte") %>' NavigateUrl='<%# "/LORSANIX/Cita/cit_CitaTransporte_ABC.aspx?IDCitaTransporte=" + DataBinder.Eval(Container.DataItem, "IDCitaTransporte") + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoRecepcion=" + DataBinder.Eval(Container.DataItem, "IDTipoRecepcion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="lnkDetalle" runat="server" Text="Detalle" NavigateUrl='<%# "/LORSANIX/Cita/cit_CitaTransporteDet.aspx?IDCitaTransporte=" + DataBinder.Eval(Container.DataItem, "IDCitaTransporte") + "&Url=/LORSANIX/Cita/cit_CitaTransporte.aspx" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDTipoRecepcion" HeaderText="IDTipoRecepcion" SortExpression="CT.IDTipoRecepcion" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" SortExpression="TR.Nombre" />
            <asp:BoundColumn DataField="IDEstadoCita" HeaderText="IDEstadoCita" SortExpression="IDEstadoCita" />
            <asp:BoundColumn DataField="NombreEstadoCita" HeaderText="NombreEstadoCita" SortExpression="EstadoCita" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="CT.IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="CT.IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" />
            <asp:BoundColumn DataField="NombrePeriodoCita" HeaderText="NombrePeriodoCita" />
            <asp:BoundColumn DataField="FechaHoraInicio" HeaderText="FechaHoraInicio" SortExpression="FechaHoraInicio" />
            <asp:BoundColumn DataField="FechaHoraFin" HeaderText="FechaHoraFin" SortExpression="FechaHoraFin" />
            <asp:BoundColumn DataField="PlacaTractor" HeaderText="PlacaTractor" SortExpression="PlacaTractor" />
            <asp:BoundColumn DataField="NombreOperador" HeaderText="NombreOperador" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblSort1" runat="server" Visible="False" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
</form>
</body>
</html>
