<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UsuarioRol" %>
<html>
<head><title>Roles de usuario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar Filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="Usuario" SortExpression="IDUsuario">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUsuario") %>' NavigateUrl='<%# "UsuarioRol_ABC.aspx?IDUsuario=" + DataBinder.Eval(Container.DataItem, "IDUsuario") + "&IDRol=" + DataBinder.Eval(Container.DataItem, "IDRol") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="Nombre Usuario" SortExpression="NombreUsuario" />
            <asp:BoundColumn DataField="ApellidoPaterno" HeaderText="Apellido Paterno" SortExpression="ApellidoPaterno" />
            <asp:BoundColumn DataField="ApellidoMaterno" HeaderText="Apellido Materno" SortExpression="ApellidoMaterno" />
            <asp:BoundColumn DataField="IDRol" HeaderText="Rol" SortExpression="IDRol" />
            <asp:BoundColumn DataField="NombreRol" HeaderText="Nombre Rol" SortExpression="NombreRol" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='UsuarioRol_ABC.aspx?IDUsuario=0&IDRol=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
</form>
</body>
</html>
