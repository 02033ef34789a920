<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoProductoDet" %>
<html>
<head><title>Pallets del producto</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Pallets del producto</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtIDProd" runat="server" style="display:none" />
    <asp:TextBox id="txtIDTipoProd" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipoProducto" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDDivisionProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtIDGrupoProducto" runat="server" style="display:none" />
    <asp:TextBox id="txtIDFamiliaProducto" runat="server" style="display:none" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtIDLinVenta" runat="server" style="display:none" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    Definición de almacenaje <asp:TextBox id="txtIDDefinicionAlmacenaje" runat="server" />
    <asp:TextBox id="txtNombreDefinicionAlmacenaje" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto" SortExpression="IDConjunto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoProductoDetConjunto.aspx?IDBodega=" + txtIDBodega.Text + "&IDCompania=" + txtIDCompania.Text + "&IDProducto=" + Server.UrlEncode(txtIDProducto.Text) + "&IDTipoProducto=" + txtIDTipoProducto.Text + "&IDLineaVenta=" + txtIDLineaVenta.Text + "&IDDefinicionAlmacenaje=" + txtIDDefinicionAlmacenaje.Text + "&IDConjunto=" + Server.UrlEncode(Eval("IDConjunto").ToString()) + "&IDProd=" + Server.UrlEncode(txtIDProd.Text) + "&IDTipoProd=" + txtIDTipoProd.Text + "&IDDivisionProducto=" + txtIDDivisionProducto.Text + "&IDGrupoProducto=" + txtIDGrupoProducto.Text + "&IDFamiliaProducto=" + txtIDFamiliaProducto.Text + "&IDLinVenta=" + txtIDLinVenta.Text + "&Tipo=" + txtTipo.Text %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
