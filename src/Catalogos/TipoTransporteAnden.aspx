<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoTransporteAnden" %>
<html>
<head><title>Tipos de transporte por andén</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=0&IDBodega=0&IDAnden=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDTipoTransporte" SortExpression="IDTipoTransporte">
                <ItemTemplate><asp:HyperLink id="lnkTipoTransporte" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDTipoTransporte") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/IDTipoTransporteAnden_ABC.aspx?IDTipoTransporte=" + DataBinder.Eval(Container.DataItem, "IDTipoTransporte") + "&IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDAnden=" + DataBinder.Eval(Container.DataItem, "IDAnden") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreTipoTransporte" HeaderText="NombreTipoTransporte" SortExpression="TT.Nombre" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="B.Nombre" />
            <asp:BoundColumn DataField="IDAnden" HeaderText="IDAnden" SortExpression="IDAnden" />
            <asp:BoundColumn DataField="NombreAnden" HeaderText="NombreAnden" SortExpression="A.Nombre" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
