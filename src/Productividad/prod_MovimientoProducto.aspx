<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_MovimientoProducto" %>
<html>
<head><title>Movimientos de producto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto', 'width=600,height=500,scrollbars=yes')" />
    Tipo de transacción <asp:TextBox id="txtIDTipoTransaccion" runat="server" />
    <asp:TextBox id="txtNombreTipoTransaccion" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdTipoTransaccion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_TipoTransaccion.aspx', 'TipoTransaccion', 'width=600,height=500,scrollbars=yes')" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'EstadoCalidad', 'width=600,height=500,scrollbars=yes')" />
    Unidad de medida <asp:TextBox id="txtIDUnidadMedida" runat="server" />
    <asp:TextBox id="txtNombreUnidadMedida" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdUnidadMedida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UnidadMedida', 'UnidadMedida', 'width=600,height=500,scrollbars=yes')" />
    Fecha <asp:TextBox id="txtFecha" runat="server" />
    <input type="button" value="..." id="cmdFecha" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFecha', 'Calendario', 'width=400,height=300')" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" AutoPostBack="True" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDUsuario" HeaderText="IDUsuario" />
            <asp:BoundColumn DataField="NombreUsuario" HeaderText="NombreUsuario" />
            <asp:BoundColumn DataField="IDTipoTransaccion" HeaderText="IDTipoTransaccion" />
            <asp:BoundColumn DataField="NombreTipoTransaccion" HeaderText="NombreTipoTransaccion" />
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="CajaXConjunto" HeaderText="CajaXConjunto" />
            <asp:BoundColumn DataField="UnidadXCaja" HeaderText="UnidadXCaja" />
            <asp:BoundColumn DataField="IDUnidadMedida" HeaderText="IDUnidadMedida" />
            <asp:BoundColumn DataField="NombreUnidadMedida" HeaderText="NombreUnidadMedida" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
