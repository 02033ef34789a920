<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RutaDestino" %>
<html>
<head><title>Destinos por ruta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/RutaDestino_ABC.aspx?IDRuta=0&IDDestino=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDRuta" HeaderText="IDRuta" SortExpression="IDRuta" />
            <asp:BoundColumn DataField="NombreRuta" HeaderText="NombreRuta" SortExpression="R.Nombre" />
            <asp:TemplateColumn HeaderText="IDDestino" SortExpression="IDDestino">
                <ItemTemplate><asp:HyperLink id="lnkDestino" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "IDDestino") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/RutaDestino_ABC.aspx?IDRuta=" + DataBinder.Eval(Container.DataItem, "IDRuta") + "&IDDestino=" + DataBinder.Eval(Container.DataItem, "IDDestino") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" SortExpression="D.Nombre" />
            <asp:BoundColumn DataField="Secuencia" HeaderText="Secuencia" SortExpression="RD.Secuencia" />
            <asp:BoundColumn DataField="Kilometros" HeaderText="Kilometros" SortExpression="RD.Kilometros" />
            <asp:BoundColumn DataField="ValorComparativo" HeaderText="ValorComparativo" SortExpression="RD.ValorComparativo" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
