<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_EtiquetaSalidaDet" %>
<html>
<head><title>sld_EtiquetaSalidaDet</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtDocto" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtIDEmbarque" runat="server" />
    <asp:TextBox id="txtIDEstadoEmbarque" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    <asp:TextBox id="txtTipoSalidaID" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    <asp:DropDownList id="ddlIDEmbarque" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDDetalleEmbarque" runat="server" />
    <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <asp:TextBox id="txtOrdenCompra1" runat="server" />
    <asp:TextBox id="txtBultos" runat="server" />
    <asp:TextBox id="txtOrdenCompra2" runat="server" />
    <asp:TextBox id="txtOrdenCompra3" runat="server" />
    <asp:TextBox id="txtFactura" runat="server" />
    <asp:TextBox id="txtFecha" runat="server" />
    <asp:TextBox id="txtPallet" runat="server" />
    <asp:TextBox id="txtProveedor" runat="server" />
    <asp:TextBox id="txtDestino" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="Detalle" SortExpression="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDSubDetalleSalida" HeaderText="Subdetalle" SortExpression="IDSubdetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAndenID" id="cmdAndenID" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
</form>
</body>
</html>
