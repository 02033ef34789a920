<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.BodegaCompaniaCajon" %>
<html>
<head><title>Cajones por bodega y compañía</title></head>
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
            <asp:BoundColumn DataField="IDAreaCajon" HeaderText="IDAreaCajon" SortExpression="IDAreaCajon" />
            <asp:BoundColumn DataField="NombreAreaCajon" HeaderText="NombreAreaCajon" />
            <asp:BoundColumn DataField="IDPasilloCajon" HeaderText="IDPasilloCajon" SortExpression="IDPasilloCajon" />
            <asp:BoundColumn DataField="NombrePasilloCajon" HeaderText="NombrePasilloCajon" />
            <asp:BoundColumn DataField="IDLadoCajon" HeaderText="IDLadoCajon" SortExpression="IDLadoCajon" />
            <asp:BoundColumn DataField="IDCajon" HeaderText="IDCajon" SortExpression="IDCajon" />
            <asp:BoundColumn DataField="Prioridad" HeaderText="Prioridad" SortExpression="Prioridad" />
            <asp:TemplateColumn>
                <ItemTemplate><asp:HyperLink id="hlModifica" runat="server" Text="Modificar" NavigateUrl='<%# "BodegaCompaniaCajon_ABC.aspx?IDBodega=" + Eval("IDBodega") + "&IDCompania=" + Eval("IDCompania") + "&IDAreaCajon=" + Eval("IDAreaCajon") + "&IDPasilloCajon=" + Server.UrlEncode(Eval("IDPasilloCajon").ToString()) + "&IDLadoCajon=" + Eval("IDLadoCajon") + "&IDCajon=" + Eval("IDCajon") %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='BodegaCompaniaCajon_ABC.aspx?IDBodega=0&IDCompania=0&IDAreaCajon=0&IDPasilloCajon=0&IDLadoCajon=0&IDCajon=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
