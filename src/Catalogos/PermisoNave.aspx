<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PermisoNave" %>
<html>
<head><title>Permisos a naves</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='PermisoNave_ABC.aspx?IDUsuario=0&IDBodega=0&IDNave=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:TemplateColumn HeaderText="IDUsuario" SortExpression="IDUsuario">
                <ItemTemplate><asp:HyperLink id="lnkPermisoNave" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUsuario") %>' NavigateUrl='<%# "PermisoNave_ABC.aspx?IDUsuario=" + HttpUtility.UrlEncode(Convert.ToString(DataBinder.Eval(Container.DataItem, "IDUsuario"))) + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDNave=" + DataBinder.Eval(Container.DataItem, "IDNave") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="NombreUsuario" />
            <asp:BoundColumn DataField="ApellidoPaterno" HeaderText="ApellidoPaterno" />
            <asp:BoundColumn DataField="ApellidoMaterno" HeaderText="ApellidoMaterno" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" SortExpression="IDNave" />
            <asp:BoundColumn DataField="NombreNave" HeaderText="NombreNave" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
</form>
</body>
</html>
