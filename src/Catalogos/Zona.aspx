<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Zona" %>
<html>
<head><title>Zonas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDZona" HeaderText="Zona" SortExpression="IDZona" DataNavigateUrlField="IDZona" DataNavigateUrlFormatString="Zona_ABC.aspx?IDZona={0}" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Nmonico" HeaderText="Nmonico" SortExpression="Nmonico" />
            <asp:BoundColumn DataField="NombreEstado" HeaderText="Estado" SortExpression="NombreEstado" />
            <asp:BoundColumn DataField="CodigoArea" HeaderText="Código de área" SortExpression="CodigoArea" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='Zona_ABC.aspx?IDZona=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
