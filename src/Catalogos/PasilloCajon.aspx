<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PasilloCajon" %>
<html>
<head><title>Pasillos de cajón</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="Bodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreAreaCajon" HeaderText="Area cajón" SortExpression="IDAreaCajon" />
            <asp:TemplateColumn HeaderText="Pasillo cajón" SortExpression="IDPasilloCajon">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDPasilloCajon") %>' NavigateUrl='<%# "PasilloCajon_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAreaCajon=" + DataBinder.Eval(Container.DataItem, "IDAreaCajon") + "&IDPasilloCajon=" + DataBinder.Eval(Container.DataItem, "IDPasilloCajon") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='PasilloCajon_ABC.aspx?IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
