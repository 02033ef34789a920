<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Prioridad" %>
<html>
<head><title>Prioridades</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" onclick="location.href='/LORSANIX/Catalogos/Prioridad_ABC.aspx?IDPrioridad=0&Nombre=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDPrioridad" SortExpression="IDPrioridad">
                <ItemTemplate><asp:HyperLink id="lnkPrioridad" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDPrioridad") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Prioridad_ABC.aspx?IDPrioridad=" + DataBinder.Eval(Container.DataItem, "IDPrioridad") + "&Nombre=" + System.Web.HttpUtility.UrlEncode(Convert.ToString(DataBinder.Eval(Container.DataItem, "Nombre"))) %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="Porcentaje" HeaderText="Porcentaje" SortExpression="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexSistema.aspx'" />
</form>
</body>
</html>
