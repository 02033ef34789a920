<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierreSurtidoRemisionII" %>
<html>
<head><title>Cierre de Surtido Remision</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtEmbarque" runat="server" />
    <asp:TextBox id="txtTipoUnidadIDAnt" runat="server" />
    <asp:TextBox id="txtUnidadIDAnt" runat="server" />
    <asp:TextBox id="txtDetEmbarque" runat="server" />
    <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" />
    <asp:TextBox id="txtVolumen" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="Documento" SortExpression="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="Partida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="Surtida" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdCierre" id="cmdCierre" runat="server" />
    <input type="submit" value="cmdRegresar2" id="cmdRegresar2" runat="server" />
    <input type="submit" value="cmdCerrar3" id="cmdCerrar3" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <input type="submit" value="cmdCancelaSurtido" id="cmdCancelaSurtido" runat="server" />
</form>
</body>
</html>
