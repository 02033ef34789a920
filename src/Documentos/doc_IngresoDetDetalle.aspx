<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_IngresoDetDetalle" %>
<html>
<head><title>Detalle de la partida del documento de entrada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:TextBox id="txtUrl" runat="server" style="display:none" />
    Documento <asp:TextBox id="txtDocto" runat="server" />
    Detalle <asp:TextBox id="txtDetalleIngreso" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    Compañía <asp:TextBox id="txtCompaniaID" runat="server" />
    <asp:TextBox id="txtCompaniaDesc" runat="server" />
    Tipo de ingreso <asp:TextBox id="txtTipoIngresoID" runat="server" />
    Producto <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    Estado de ingreso <asp:TextBox id="txtEdoIngresoID" runat="server" />
    <asp:TextBox id="txtEdoIngresoDesc" runat="server" />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:Label id="lblFacturaOriginal" runat="server" Text="Factura original" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" Text="Número de partida original" />
    <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" />
    Fecha de factura <asp:TextBox id="txtFechaFactura" runat="server" />
    Fecha de caducidad <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Cantidad pedida <asp:TextBox id="txtCantidadPedida" runat="server" />
    Cantidad importada <asp:TextBox id="txtCantidadImportada" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    Cantidad aduana <asp:TextBox id="txtCantidadAduana" runat="server" />
    <asp:Label id="lblCosto" runat="server" Text="Costo" />
    <asp:TextBox id="txtCosto" runat="server" />
    <asp:Label id="lblObservacion" runat="server" Text="Observación" />
    <asp:TextBox id="txtObs" runat="server" />
    <asp:Label id="lblNota1" runat="server" Text="Nota 1" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" Text="Nota 2" />
    <asp:TextBox id="txtNota2" runat="server" />
    <input type="button" value="Cerrar" id="Button3" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdRegresar3" runat="server" onclick="window.close()" />
</form>
</body>
</html>
