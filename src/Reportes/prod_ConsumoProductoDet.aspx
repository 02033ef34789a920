<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ConsumoProductoDet" %>
<html>
<head><title>Detalle de salidas del producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Tipo <asp:TextBox id="txtTipo" runat="server" />
    Opción <asp:TextBox id="txtOpcion" runat="server" />
    Total requerida <asp:TextBox id="txtTotalRequerida" runat="server" />
    Total asignada <asp:TextBox id="txtTotalAsignada" runat="server" />
    Total surtida <asp:TextBox id="txtTotalSurtida" runat="server" />
    Total cargada <asp:TextBox id="txtTotalCargada" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ConsumoProducto.aspx?Detalle=SI'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" />
            <asp:BoundColumn DataField="IDTipoTransaccion" HeaderText="IDTipoTransaccion" />
            <asp:BoundColumn DataField="CantidadRequerida" HeaderText="CantidadRequerida" />
            <asp:BoundColumn DataField="CantidadAsignada" HeaderText="CantidadAsignada" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
            <asp:BoundColumn DataField="CantidadCargada" HeaderText="CantidadCargada" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ConsumoProducto.aspx?Detalle=SI'" />
</form>
</body>
</html>
