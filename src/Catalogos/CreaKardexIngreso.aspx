<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CreaKardexIngreso" %>
<html>
<head><title>Kardex por ingreso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CreaKardexIngreso_ABC.aspx?IDBodega=0&IDCompania=0&IDTipoIngreso=0&IDTipoTransaccion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" SortExpression="NombreTipoIngreso" />
            <asp:TemplateColumn HeaderText="IDTipoTransaccion" SortExpression="IDTipoTransaccion">
                <ItemTemplate><asp:HyperLink id="lnkTipoTransaccion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CreaKardexIngreso_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDTipoIngreso=" + DataBinder.Eval(Container.DataItem, "IDTipoIngreso") + "&IDTipoTransaccion=" + DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" SortExpression="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="Tipo" HeaderText="Tipo" SortExpression="Tipo" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
