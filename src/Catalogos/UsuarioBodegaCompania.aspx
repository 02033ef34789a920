<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UsuarioBodegaCompania" %>
<html>
<head><title>Usuario Bodega Compañía</title></head>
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
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDUsuario") %>' NavigateUrl='<%# "UsuarioBodegaCompania_ABC.aspx?IDUsuario=" + DataBinder.Eval(Container.DataItem, "IDUsuario") + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="Nombre Usuario" SortExpression="NombreUsuario" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="Nombre Bodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="Compañía" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="Nombre Compañía" SortExpression="NombreCompania" />
            <asp:BoundColumn DataField="EsSupervisor" HeaderText="Es Supervisor" SortExpression="EsSupervisor" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='UsuarioBodegaCompania_ABC.aspx?IDUsuario=0&IDBodega=0&IDCompania=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSeguridadSistema.aspx'" />
</form>
</body>
</html>
