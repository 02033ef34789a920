<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Cajon" %>
<html>
<head><title>Cajones</title></head>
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
            <asp:BoundColumn DataField="IDPasilloCajon" HeaderText="Pasillo cajón" SortExpression="IDPasilloCajon" />
            <asp:BoundColumn DataField="IDLadoCajon" HeaderText="Lado cajón" SortExpression="IDLadoCajon" />
            <asp:TemplateColumn HeaderText="Cajón" SortExpression="C.IDCajon">
                <ItemTemplate><asp:HyperLink id="Hiper1" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDCajon") %>' NavigateUrl='<%# "Cajon_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAreaCajon=" + DataBinder.Eval(Container.DataItem, "IDAreaCajon") + "&IDPasilloCajon=" + DataBinder.Eval(Container.DataItem, "IDPasilloCajon") + "&IDLadoCajon=" + DataBinder.Eval(Container.DataItem, "IDLadoCajon") + "&IDCajon=" + DataBinder.Eval(Container.DataItem, "IDCajon") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDEstadoCajon" HeaderText="Estado" SortExpression="IDEstadoCajon" />
            <asp:BoundColumn DataField="NombreBloqueo" HeaderText="Bloqueo" SortExpression="IDBloqueo" />
            <asp:TemplateColumn HeaderText="Detalle">
                <ItemTemplate><asp:HyperLink id="Hiper2" runat="server" Text="Detalle" NavigateUrl='<%# "Cajon_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAreaCajon=" + DataBinder.Eval(Container.DataItem, "IDAreaCajon") + "&IDPasilloCajon=" + DataBinder.Eval(Container.DataItem, "IDPasilloCajon") + "&IDLadoCajon=" + DataBinder.Eval(Container.DataItem, "IDLadoCajon") + "&IDCajon=" + DataBinder.Eval(Container.DataItem, "IDCajon") + "&Detalle=SI" %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='Cajon_ABC.aspx?IDBodega=0&IDAreaCajon=0&IDPasilloCajon=0&IDLadoCajon=0&IDCajon=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
