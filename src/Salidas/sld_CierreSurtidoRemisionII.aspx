<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_CierreSurtidoRemisionII" %>
<html>
<head><title>Cierre de surtido de remisión</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetEmbarque" runat="server" />
    Tipo de embarque <asp:TextBox id="txtIDTipoEmbarque" runat="server" />
    <asp:TextBox id="txtNombreTipoEmbarque" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    Andén <asp:TextBox id="txtAndenID" runat="server" />
    <asp:TextBox id="txtAndenDesc" runat="server" />
    <asp:Label id="lblPesoVolumen" runat="server" Text="Peso / Volumen" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:Label id="lblDiagonal" runat="server" Text="/" />
    <asp:TextBox id="txtVolumen" runat="server" />
    Tipo de transporte <asp:TextBox id="txtTipoUnidadIDAnt" runat="server" />
    Unidad de transporte <asp:TextBox id="txtUnidadIDAnt" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoSalida" HeaderText="IDDocumentoSalida" SortExpression="IDDocumentoSalida" />
            <asp:BoundColumn DataField="IDDetalleSalida" HeaderText="IDDetalleSalida" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="CantidadSurtida" HeaderText="CantidadSurtida" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Cierre" id="cmdCierre" runat="server" />
    <input type="submit" value="Cancela surtido" id="cmdCancelaSurtido" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_CierraEmbarqueRemision.aspx?BodegaID=' + document.Form1.txtBodegaID.value" />
    <input type="button" value="Cerrar" id="cmdCerrar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
</form>
</body>
</html>
