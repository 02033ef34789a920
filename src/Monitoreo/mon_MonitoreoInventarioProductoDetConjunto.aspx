<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.mon_MonitoreoInventarioProductoDetConjunto" %>
<html>
<head><title>Pallets del producto por ubicación</title></head>
<body>
<form id="Form1" runat="server">
    <h3>Pallets del producto por ubicación</h3>
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:TemplateColumn HeaderText="IDConjunto" SortExpression="IDConjunto">
                <ItemTemplate><asp:HyperLink runat="server" Text='<%# Eval("IDConjunto") %>' NavigateUrl='<%# "/LORSANIX/Monitoreo/mon_MonitoreoInventarioProductoDetConjuntoDet.aspx?IDBodega=" + txtIDBodega.Text + "&IDCompania=" + txtIDCompania.Text + "&IDProducto=" + Server.UrlEncode(txtIDProducto.Text) + "&IDEstadoCalidad=" + txtIDEstadoCalidad.Text + "&IDUsoUbicacion=" + txtIDUsoUbicacion.Text + "&IDTipoUbicacion=" + txtIDTipoUbicacion.Text + "&IDConjunto=" + Server.UrlEncode(Eval("IDConjunto").ToString()) + "&Tipo=" + txtTipo.Text + "&IDProd=" + Server.UrlEncode(txtIDProd.Text) + "&IDEdoCalidad=" + txtIDEdoCalidad.Text + "" %>' /></ItemTemplate>
            </asp:TemplateColumn>
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="NombreUbicacion" HeaderText="NombreUbicacion" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="LoteInterno" HeaderText="LoteInterno" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    Uso de ubicación <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Tipo de ubicación <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreTipoUbicacion" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtTipo" runat="server" style="display:none" />
    <asp:TextBox id="txtIDProd" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoCalidad" runat="server" style="display:none" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
</form>
</body>
</html>
