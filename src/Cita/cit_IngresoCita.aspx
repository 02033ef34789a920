<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_IngresoCita" %>
<html>
<head><title>Ingreso por cita</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="Button1" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="button" value="Fecha" id="cmdFecha" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtBusqueda', 'Calendario', 'width=400,height=300')" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDCitaTransporte" SortExpression="IDCitaTransporte">
                <ItemTemplate><asp:HyperLink id="lnkCita" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDCitaTransporte") %>' NavigateUrl='<%# "/LORSANIX/Cita/cit_DoctosEntradaEnCita.aspx?IDCitaTransporte=" + DataBinder.Eval(Container.DataItem, "IDCitaTransporte") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDTipoRecepcion" HeaderText="IDTipoRecepcion" SortExpression="CT.IDTipoRecepcion" />
            <asp:BoundColumn DataField="NombreTipoRecepcion" HeaderText="NombreTipoRecepcion" SortExpression="TR.Nombre" />
            <asp:BoundColumn DataField="IDEstadoCita" HeaderText="IDEstadoCita" SortExpression="CT.IDEstadoCita" />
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
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexTransporte.aspx'" />
</form>
</body>
</html>
