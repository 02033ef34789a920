<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CalendarioCompra" %>
<html>
<head><title>Calendario de compras</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Buscar por <asp:DropDownList id="ddlBusqueda" runat="server" />
    <asp:TextBox id="txtBusqueda" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Alta" id="cmdAlta" runat="server" onclick="location.href='/LORSANIX/Catalogos/CalendarioCompra_ABC.aspx?IDBodega=0&IDCompania=0&IDDivisionProducto=0&Dia=0'" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" SortExpression="B.Nombre" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" SortExpression="IDCompania" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" SortExpression="C.Nombre" />
            <asp:BoundColumn DataField="IDDivisionProducto" HeaderText="IDDivisionProducto" SortExpression="IDDivisionProducto" />
            <asp:BoundColumn DataField="NombreDivisionProducto" HeaderText="NombreDivisionProducto" SortExpression="D.Nombre" />
            <asp:TemplateColumn HeaderText="Dia" SortExpression="CC.Dia">
                <ItemTemplate><asp:HyperLink id="lnkDia" runat="server" Text='<%# DataBinder.Eval(Container.DataItem, "Dia") %>' NavigateUrl='<%# "/LORSANIX/Catalogos/CalendarioCompra_ABC.aspx?IDBodega=" + DataBinder.Eval(Container.DataItem, "IDBodega") + "&IDCompania=" + DataBinder.Eval(Container.DataItem, "IDCompania") + "&IDDivisionProducto=" + DataBinder.Eval(Container.DataItem, "IDDivisionProducto") + "&Dia=" + DataBinder.Eval(Container.DataItem, "Dia") %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="DiasCalculo" HeaderText="DiasCalculo" SortExpression="DiasCalculo" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" SortExpression="FechaInicio" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" SortExpression="FechaFin" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="TipoPromedio" HeaderText="TipoPromedio" SortExpression="TipoPromedio" />
            <asp:BoundColumn DataField="TipoCalculo" HeaderText="TipoCalculo" SortExpression="TipoCalculo" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexCatalogo.aspx'" />
</form>
</body>
</html>
