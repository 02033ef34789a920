<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_ProductividadUsuarioConsolidadoDet" %>
<html>
<head><title>Productividad de usuario consolidada por usuario</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    Clase de transacción <asp:TextBox id="txtClaseTransaccion" runat="server" />
    <asp:TextBox id="txtNombreClaseTransaccion" runat="server" />
    <asp:CheckBox id="chkPaginacion" runat="server" Text="Paginación" AutoPostBack="True" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidado.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True" PageSize="10">
        <Columns>
            <asp:HyperLinkColumn DataTextField="IDUsuario" DataNavigateUrlField="IDUsuario" DataNavigateUrlFormatString="prod_ProductividadUsuarioConsolidadoDetTipoTransaccion.aspx?IDUsuario={0}" HeaderText="IDUsuario" SortExpression="IDUsuario" />
            <asp:BoundColumn DataField="Nombre" HeaderText="Nombre" SortExpression="Nombre" />
            <asp:BoundColumn DataField="ApellidoPaterno" HeaderText="ApellidoPaterno" SortExpression="ApellidoPaterno" />
            <asp:BoundColumn DataField="ApellidoMaterno" HeaderText="ApellidoMaterno" SortExpression="ApellidoMaterno" />
            <asp:BoundColumn DataField="Unidades" HeaderText="Unidades" SortExpression="Unidades" />
        </Columns>
    </asp:DataGrid>
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='prod_ProductividadUsuarioConsolidado.aspx'" />
</form>
</body>
</html>
