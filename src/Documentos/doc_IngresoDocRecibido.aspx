<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_IngresoDocRecibido" %>
<html>
<head><title>Partidas recibidas del documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    <asp:TextBox id="txtNombreTipoIngreso" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" SortExpression="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    <asp:CheckBox id="chkPaginacion1" runat="server" AutoPostBack="True" Text="Paginación" />
    <asp:DataGrid id="DGDatos1" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <PagerStyle Mode="NumericPages" />
        <Columns>
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" />
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="NombreUsuario" />
            <asp:BoundColumn DataField="IDTipoTransaccion" HeaderText="IDTipoTransaccion" SortExpression="IDTipoTransaccion" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtTotalCantidadPedida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibida" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduana" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalPeso" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalVolumen" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadRecibidaDet" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalCantidadAduanaDet" runat="server" style="display:none" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href=document.Form1.txtUrl.value" />
</form>
</body>
</html>
