<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Estacion" %>
<html>
<head><title>Estaciones</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    Buscar por: <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:TemplateColumn HeaderText="IDEstacion" SortExpression="IDEstacion">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDEstacion") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Estacion_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDEstacion=" + DataBinder.Eval(Container.DataItem, "IDEstacion") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Estacion_ABC.aspx?IDBodega=0&amp;IDEstacion=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
