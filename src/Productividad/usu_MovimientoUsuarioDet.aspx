<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.usu_MovimientoUsuarioDet" %>
<html>
<head><title>Detalle de movimientos del usuario</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Fecha <asp:Label id="lblTimeStamp" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" />
    <asp:TextBox id="txtNombreUsuario" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    Unidad de medida <asp:TextBox id="txtIDUnidadMedida" runat="server" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" />
    Fecha <asp:TextBox id="txtFecha" runat="server" />
    Tipo <asp:TextBox id="txtTipo" runat="server" />
    <asp:TextBox id="txtIDUsu" runat="server" Visible="False" />
    <asp:TextBox id="txtIDProd" runat="server" Visible="False" />
    <asp:TextBox id="txtIDTpoTransaccion" runat="server" Visible="False" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="history.back()" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:BoundColumn DataField="IDConjunto" HeaderText="IDConjunto" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" />
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="NombreUsuario" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" />
            <asp:BoundColumn DataField="NombreUnidadMedida" HeaderText="NombreUnidadMedida" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="history.back()" />
</form>
</body>
</html>
