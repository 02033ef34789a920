<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_CierreInventarioCiclicoDet" %>
<html>
<head><title>Diferencias del inventario cíclico de la ubicación</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" /><br />
    <asp:TextBox id="txtUrl" runat="server" Visible="False" />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /> <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /> <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Tipo de ingreso: <asp:TextBox id="txtIDTipoIngreso" runat="server" /> <asp:TextBox id="txtNombreTipoIngreso" runat="server" /><br />
    Origen: <asp:TextBox id="txtIDOrigen" runat="server" /> <asp:TextBox id="txtNombreOrigen" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Nave: <asp:TextBox id="txtIDNave" runat="server" />
    Área: <asp:TextBox id="txtIDArea" runat="server" />
    Sector: <asp:TextBox id="txtIDSector" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasillo" runat="server" />
    Lado: <asp:TextBox id="txtIDLado" runat="server" /><br />
    Uso de ubicación: <asp:TextBox id="txtIDUsoUbicacion" runat="server" /> <asp:TextBox id="txtNombreUsoUbicacion" runat="server" /><br />
    Tipo de ubicación: <asp:TextBox id="txtIDTipoUbicacion" runat="server" /> <asp:TextBox id="txtNombreTipoUbicacion" runat="server" /><br />
    Nave: <asp:TextBox id="txtIDNaveU" runat="server" />
    Área: <asp:TextBox id="txtIDAreaU" runat="server" />
    Sector: <asp:TextBox id="txtIDSectorU" runat="server" />
    Pasillo: <asp:TextBox id="txtIDPasilloU" runat="server" />
    Lado: <asp:TextBox id="txtIDLadoU" runat="server" />
    Posición X: <asp:TextBox id="txtPosX" runat="server" />
    Posición Y: <asp:TextBox id="txtPosY" runat="server" />
    Capacidad: <asp:TextBox id="txtCapacidad" runat="server" /><br />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDCompania" HeaderText="IDCompania" />
            <asp:BoundColumn DataField="IDEstadoInventario" HeaderText="IDEstadoInventario" SortExpression="IDEstadoInventario" />
            <asp:BoundColumn DataField="NombreEstadoInventario" HeaderText="NombreEstadoInventario" />
            <asp:BoundColumn DataField="CantidadCC" HeaderText="CantidadCC" />
            <asp:BoundColumn DataField="CantidadSis" HeaderText="CantidadSis" />
            <asp:BoundColumn DataField="Diferencia" HeaderText="Diferencia" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="FechaCaducidad" HeaderText="FechaCaducidad" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn HeaderText="TipoAccion" />
            <asp:BoundColumn HeaderText="Accion" />
            <asp:TemplateColumn HeaderText="Ajuste">
                <ItemTemplate><asp:HyperLink id="hlAjuste" runat="server" Text="Ajustar" Target="_blank" NavigateUrl='<%# "inv_CierreInventarioCiclicoDetRecepcionPartida.aspx?IDBodega=" + txtIDBodega.Text + "&IDCompania=" + txtIDCompania.Text + "&IDUbicacion=" + txtIDUbicacion.Text + "&IDTipoIngreso=" + txtIDTipoIngreso.Text + "&IDOrigen=" + Server.UrlEncode(txtIDOrigen.Text) + "&IDProducto=" + Server.UrlEncode(Convert.ToString(DataBinder.Eval(Container.DataItem, "IDProducto"))) + "&Cantidad=" + (Convert.ToDouble(DataBinder.Eval(Container.DataItem, "CantidadCC")) - Convert.ToDouble(DataBinder.Eval(Container.DataItem, "CantidadSis"))) + "&LoteFabricante=" + Server.UrlEncode(Convert.ToString(DataBinder.Eval(Container.DataItem, "LoteFabricante")).Replace("+", "|").Replace("&", "[")) + "&LoteProveedor=" + Server.UrlEncode(Convert.ToString(DataBinder.Eval(Container.DataItem, "LoteProveedor")).Replace("+", "|").Replace("&", "[")) + "&FechaCaducidad=" + DataBinder.Eval(Container.DataItem, "FechaCaducidad", "{0:dd/MM/yyyy}") + "&TipoAccion=" + (Convert.ToDouble(DataBinder.Eval(Container.DataItem, "Diferencia")) == 0 ? 0 : (Convert.ToDouble(DataBinder.Eval(Container.DataItem, "CantidadCC")) > 0 && Convert.ToDouble(DataBinder.Eval(Container.DataItem, "CantidadSis")) > 0 ? 1 : 2) + (Convert.ToDouble(DataBinder.Eval(Container.DataItem, "Diferencia")) < 0 ? 2 : 0)) %>' /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
