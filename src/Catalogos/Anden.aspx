<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Anden" %>
<html>
<head><title>Andenes</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=0&IDAnden=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDAnden">
                <ItemTemplate><asp:HyperLink id="lnkAnden" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDAnden") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Anden_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDTipoAnden" HeaderText="IDTipoAnden" SortExpression="IDTipoAnden" />
            <asp:BoundColumn DataField="NombreTipoAnden" HeaderText="NombreTipoAnden" />
            <asp:BoundColumn DataField="IDEstadoAnden" HeaderText="IDEstadoAnden" SortExpression="IDEstadoAnden" />
            <asp:BoundColumn DataField="NombreEstadoAnden" HeaderText="NombreEstadoAnden" />
            <asp:BoundColumn DataField="IDUsoAnden" HeaderText="IDUsoAnden" SortExpression="IDUsoAnden" />
            <asp:BoundColumn DataField="NombreUsoAnden" HeaderText="NombreUsoAnden" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
