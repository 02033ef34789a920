<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_CompraProducto" %>
<html>
<head><title>Sugerencia de compra de producto</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Día <asp:DropDownList id="ddlDia" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtDia" runat="server" />
    Hoy <asp:TextBox id="txtDiaHoy" runat="server" />
    Fecha <asp:TextBox id="txtFecha" runat="server" />
    <input type="submit" value="Calcular" id="cmdCalcular" runat="server" />
    <input type="button" value="Comprar producto" id="cmdComprarProducto" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" SortExpression="NombreProducto" />
            <asp:BoundColumn DataField="TipoPromedio" HeaderText="TipoPromedio" />
            <asp:BoundColumn DataField="TipoCalculo" HeaderText="TipoCalculo" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="DiasInventarioSeguro" HeaderText="DiasInventarioSeguro" />
            <asp:BoundColumn DataField="DiasEntregaProveedor" HeaderText="DiasEntregaProveedor" />
            <asp:BoundColumn DataField="CantidadPromedio" HeaderText="CantidadPromedio" />
            <asp:BoundColumn DataField="CantidadInventarioMinimo" HeaderText="CantidadInventarioMinimo" />
            <asp:BoundColumn DataField="CantidadMinima" HeaderText="CantidadMinima" />
            <asp:BoundColumn DataField="CantidadMaxima" HeaderText="CantidadMaxima" />
            <asp:BoundColumn DataField="CantidadDisponible" HeaderText="CantidadDisponible" />
            <asp:BoundColumn DataField="CantidadPorRecibir" HeaderText="CantidadPorRecibir" />
            <asp:BoundColumn DataField="CantidadPorOrdenar" HeaderText="CantidadPorOrdenar" SortExpression="CantidadPorOrdenar" />
            <asp:BoundColumn DataField="EsProductoSustituto" HeaderText="EsProductoSustituto" />
            <asp:BoundColumn DataField="IDProductoBase" HeaderText="IDProductoBase" />
            <asp:BoundColumn DataField="NombreProductoBase" HeaderText="NombreProductoBase" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
