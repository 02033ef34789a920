<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ConsumoProductoDetIngreso" %>
<html>
<head><title>Detalle de ingresos del producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" RepeatDirection="Horizontal">
        <asp:ListItem Value="1" Selected="True">Todos</asp:ListItem>
        <asp:ListItem Value="2">En el periodo</asp:ListItem>
    </asp:RadioButtonList>
    <asp:Label id="lblFechaInicial" runat="server" Text="Fecha inicial" /> <asp:TextBox id="txtFechaInicial" runat="server" />
    <asp:Label id="lblFechaFinal" runat="server" Text="Fecha final" /> <asp:TextBox id="txtFechaFinal" runat="server" />
    Total pedida <asp:TextBox id="txtTotalPedida" runat="server" />
    Total recibida <asp:TextBox id="txtTotalRecibida" runat="server" />
    Total aduana <asp:TextBox id="txtTotalAduana" runat="server" />
    Total por recibir <asp:TextBox id="txtTotalPorRecibir" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ConsumoProducto.aspx?Detalle=SI'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" SortExpression="IDOrigen" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="FechaDocumento" HeaderText="FechaDocumento" SortExpression="FechaDocumento" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaInicio" HeaderText="FechaInicio" SortExpression="FechaInicio" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="FechaFin" HeaderText="FechaFin" SortExpression="FechaFin" DataFormatString="{0:dd/MM/yyyy}" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" SortExpression="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" SortExpression="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" SortExpression="CantidadAduana" />
            <asp:BoundColumn DataField="CantidadPorRecibir" HeaderText="CantidadPorRecibir" SortExpression="CantidadPorRecibir" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ConsumoProducto.aspx?Detalle=SI'" />
</form>
</body>
</html>
