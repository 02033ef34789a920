<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Impresora" %>
<html>
<head><title>Impresoras</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" AllowPaging="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="I.IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="NombreBodega" />
            <asp:BoundColumn DataField="IDImpresora" HeaderText="IDImpresora" SortExpression="IDImpresora" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="I.Nombre" />
            <asp:BoundColumn DataField="Puerto" HeaderText="Puerto" SortExpression="Puerto" />
            <asp:BoundColumn DataField="DireccionIP" HeaderText="DireccionIP" SortExpression="DireccionIP" />
            <asp:TemplateColumn>
                <ItemTemplate><asp:HyperLink id="hlModifica" runat="server" Text="Modificar" NavigateUrl='<%# "Impresora_ABC.aspx" + "?IDBodega=" + Eval("IDBodega") + "&IDImpresora=" + Eval("IDImpresora") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='Impresora_ABC.aspx?IDImpresora=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
