<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Bodega" %>
<html>
<head><title>Bodegas</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/Bodega_ABC.aspx?IDBodega=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDBodega" SortExpression="IDBodega">
                <ItemTemplate><asp:HyperLink id="lnkIDBodega" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDBodega") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/Bodega_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="RazonSocial" HeaderText="RazonSocial" SortExpression="RazonSocial" />
            <asp:BoundColumn DataField="RFC" HeaderText="RFC" SortExpression="RFC" />
            <asp:BoundColumn DataField="NMonico" HeaderText="NMonico" SortExpression="NMonico" />
            <asp:BoundColumn DataField="CorreoElectronico" HeaderText="CorreoElectronico" SortExpression="CorreoElectronico" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta1" runat="server" onclick="location.href='/LORSANIX/Catalogos/Bodega_ABC.aspx?IDBodega=0'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
