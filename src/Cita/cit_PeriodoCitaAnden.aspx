<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.cit_PeriodoCitaAnden" %>
<html>
<head><title>Horario de la cita</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de recepción <asp:TextBox id="txtIDTipoRecepcion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoRecepcion" runat="server" ReadOnly="True" />
    Tipo de transporte <asp:TextBox id="txtIDTipoTransporte" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoTransporte" runat="server" ReadOnly="True" />
    Fecha de cita <asp:TextBox id="txtFechaCita" runat="server" ReadOnly="True" />
    Día <asp:TextBox id="txtDia" runat="server" ReadOnly="True" />
    Periodo <asp:TextBox id="txtIDPeriodoCita" runat="server" ReadOnly="True" />
    Hora <asp:TextBox id="txtHora" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDAnden" runat="server" style="display:none" />
    <asp:TextBox id="txtFechaHoraInicio" runat="server" style="display:none" />
    <asp:TextBox id="txtFechaHoraFin" runat="server" style="display:none" />
    <asp:TextBox id="txtTiempoTolerancia" runat="server" style="display:none" />
    <asp:TextBox id="txtIDUnidadTiempo" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDPeriodoCita" HeaderText="IDPeriodoCita" SortExpression="IDPeriodoCita" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Dia" HeaderText="Dia" SortExpression="Dia" />
            <asp:ButtonColumn CommandName="Select" Text="Seleccionar" />
            <asp:BoundColumn DataField="Hora" HeaderText="Hora" SortExpression="Hora" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="Regresar" id="cmdRegresar3" runat="server" />
</form>
</body>
</html>
