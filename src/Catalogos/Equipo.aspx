<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Equipo" %>
<html>
<head><title>Equipos</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDEquipo" HeaderText="IDEquipo" SortExpression="IDEquipo" DataNavigateUrlField="IDEquipo" DataNavigateUrlFormatString="/LORSANIX/Catalogos/Equipo_ABC.aspx?IDEquipo={0}" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoEquipo" HeaderText="IDTipoEquipo" SortExpression="IDTipoEquipo" />
            <asp:BoundColumn DataField="NombreTipoEquipo" HeaderText="NombreTipoEquipo" SortExpression="NombreTipoEquipo" />
            <asp:BoundColumn DataField="IDEstadoEquipo" HeaderText="IDEstadoEquipo" SortExpression="IDEstadoEquipo" />
            <asp:BoundColumn DataField="NombreEstadoEquipo" HeaderText="NombreEstadoEquipo" SortExpression="NombreEstadoEquipo" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="NumeroSerie" HeaderText="NumeroSerie" SortExpression="NumeroSerie" />
            <asp:BoundColumn DataField="NumeroEconomico" HeaderText="NumeroEconomico" SortExpression="NumeroEconomico" />
            <asp:BoundColumn DataField="NumeroContenedores" HeaderText="NumeroContenedores" SortExpression="NumeroContenedores" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Equipo_ABC.aspx?IDEquipo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
</form>
</body>
</html>
