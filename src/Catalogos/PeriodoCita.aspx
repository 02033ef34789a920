<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PeriodoCita" %>
<html>
<head><title>Periodos de cita</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/PeriodoCita_ABC.aspx?IDPeriodoCita=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDPeriodoCita" DataNavigateUrlField="IDPeriodoCita" DataNavigateUrlFormatString="/LORSANIX/Catalogos/PeriodoCita_ABC.aspx?IDPeriodoCita={0}" HeaderText="IDPeriodoCita" SortExpression="IDPeriodoCita" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Dia" HeaderText="Dia" SortExpression="Dia" />
            <asp:BoundColumn DataField="Hora" HeaderText="Hora" SortExpression="Hora" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
