<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Volumen" %>
<html>
<head><title>Volúmenes</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDVolumen" HeaderText="IDVolumen" SortExpression="IDVolumen" DataNavigateUrlField="IDVolumen" DataNavigateUrlFormatString="/LORSANIX/Catalogos/Volumen_ABC.aspx?IDVolumen={0}" />
            <asp:BoundColumn DataField="LadoFrontal" HeaderText="LadoFrontal" SortExpression="LadoFrontal" />
            <asp:BoundColumn DataField="Altura" HeaderText="Altura" SortExpression="Altura" />
            <asp:BoundColumn DataField="Profundidad" HeaderText="Profundidad" SortExpression="Profundidad" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" SortExpression="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Volumen_ABC.aspx?IDVolumen=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
