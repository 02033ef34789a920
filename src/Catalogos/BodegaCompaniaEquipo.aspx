<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.BodegaCompaniaEquipo" %>
<html>
<head><title>Equipos por bodega y compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDEquipo" HeaderText="IDEquipo" SortExpression="IDEquipo" />
            <asp:BoundColumn DataField="NombreEquipo" HeaderText="NombreEquipo" />
            <asp:TemplateColumn>
                <ItemTemplate><asp:HyperLink id="hlModifica" runat="server" Text="Modificar" NavigateUrl='<%# "BodegaCompaniaEquipo_ABC.aspx" + "?IDBodega=" + Eval("IDBodega") + "&IDCompania=" + Eval("IDCompania") + "&IDEquipo=" + Eval("IDEquipo") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='BodegaCompaniaEquipo_ABC.aspx?IDBodega=0&IDCompania=0&IDEquipo=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexEquipo.aspx'" />
</form>
</body>
</html>
