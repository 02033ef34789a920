<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoInventarioProductoDet" %>
<html>
<head><title>Inventario del producto por ubicación</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Inventario del producto por ubicación</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:TemplateColumn HeaderText="IDUsoUbicacion" SortExpression="IDUsoUbicacion">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDUsoUbicacion") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoInventarioProductoDetConjunto.aspx?IDBodega=" + txtIDBodega.Text + "&IDCompania=" + txtIDCompania.Text + "&IDProducto=" + Server.UrlEncode(Eval("IDProducto").ToString()) + "&IDEstadoCalidad=" + Eval("IDEstadoCalidad") + "&IDUsoUbicacion=" + Eval("IDUsoUbicacion") + "&IDTipoUbicacion=" + Eval("IDTipoUbicacion") + "&Tipo=" + txtTipo.Text + "&IDProd=" + Server.UrlEncode(txtIDProd.Text) + "&IDEdoCalidad=" + txtIDEdoCalidad.Text + "" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="NombreUsoUbicacion" HeaderText="NombreUsoUbicacion" />
            <asp:BoundColumn DataField="IDTipoUbicacion" HeaderText="IDTipoUbicacion" SortExpression="IDTipoUbicacion" />
            <asp:BoundColumn DataField="NombreTipoUbicacion" HeaderText="NombreTipoUbicacion" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="Unidades" HeaderText="Unidades" />
        </Columns>
    </asp:DataGrid>
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDProd" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoCalidad" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
