<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.IngresoTransaccion" %>
<html>
<head><title>Transacciones de ingreso</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/IngresoTransaccion_ABC.aspx?IDTipoIngreso=0&IDTipoTransaccion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDTipoIngreso" HeaderText="IDTipoIngreso" SortExpression="IDTipoIngreso" />
            <asp:BoundColumn DataField="NombreTipoIngreso" HeaderText="NombreTipoIngreso" SortExpression="NombreTipoIngreso" />
            <asp:TemplateColumn HeaderText="IDTipoTransaccion" SortExpression="IDTipoTransaccion">
                <ItemTemplate><asp:HyperLink id="lnkIDTipoTransaccion" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/IngresoTransaccion_ABC.aspx?IDTipoIngreso=" + DataBinder.Eval(Container.DataItem, "IDTipoIngreso") + "&IDTipoTransaccion=" + DataBinder.Eval(Container.DataItem, "IDTipoTransaccion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" SortExpression="NombreTipoTransaccion" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
