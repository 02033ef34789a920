<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RotacionABC" %>
<html>
<head><title>Rotaciones ABC</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/RotacionABC_ABC.aspx?IDRotacionABC=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDRotacionABC" HeaderText="IDRotacionABC" SortExpression="IDRotacionABC" DataNavigateUrlField="IDRotacionABC" DataNavigateUrlFormatString="/LORSANIX/Catalogos/RotacionABC_ABC.aspx?IDRotacionABC={0}" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="ConteoXCiclo" HeaderText="ConteoXCiclo" SortExpression="ConteoXCiclo" />
            <asp:BoundColumn DataField="Dispersion" HeaderText="Dispersion" SortExpression="Dispersion" />
            <asp:BoundColumn DataField="Trabajo" HeaderText="Trabajo" SortExpression="Trabajo" />
            <asp:BoundColumn DataField="Nmonico" HeaderText="Nmonico" SortExpression="Nmonico" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
