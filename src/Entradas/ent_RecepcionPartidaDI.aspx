<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_RecepcionPartidaDI" %>
<html>
<head><title>Recepción de partida por distribución</title></head>
<body>
<form id="Form1" runat="server">
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Detalle ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    Producto ID <asp:TextBox id="txtProductoID" runat="server" />
    Producto desc <asp:TextBox id="txtProductoDesc" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=' + document.Form1.txtDocto.value" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    Tipo ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:TemplateColumn HeaderText="Cantidad">
                <ItemTemplate> <asp:TextBox id="txtCantidadGrid" runat="server" /></ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Total cantidad <asp:TextBox id="txtTotalCantidad" runat="server" />
    Cantidad pedida <asp:TextBox id="txtCantidadPedida" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    Cantidad aduana <asp:TextBox id="txtCantidadAduana" runat="server" />
    Nivel impresion etiqueta <asp:TextBox id="txtIDNivelImpresionEtiqueta" runat="server" />
</form>
</body>
</html>
