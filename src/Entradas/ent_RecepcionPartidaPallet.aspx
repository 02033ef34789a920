<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_RecepcionPartidaPallet" %>
<html>
<head><title>Recepción de partida por pallet</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Detalle ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    Nivel impresion etiqueta <asp:TextBox id="txtIDNivelImpresionEtiqueta" runat="server" />
    Tipo ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    Producto ID <asp:TextBox id="txtProductoID" runat="server" />
    Producto desc <asp:TextBox id="txtProductoDesc" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Cantidad pedida <asp:TextBox id="txtCantidadPedida" runat="server" />
    Cantidad recibida <asp:TextBox id="txtCantidadRecibida" runat="server" />
    Cantidad aduana <asp:TextBox id="txtCantidadAduana" runat="server" />
    Total cantidad <asp:TextBox id="txtTotalCantidad" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="LoteFabricante" HeaderText="LoteFabricante" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="CantidadPedida" HeaderText="CantidadPedida" />
            <asp:BoundColumn DataField="CantidadRecibida" HeaderText="CantidadRecibida" />
            <asp:BoundColumn DataField="CantidadAduana" HeaderText="CantidadAduana" />
            <asp:BoundColumn HeaderText="Cantidad" />
            <asp:BoundColumn HeaderText="Conjuntos" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Entradas/ent_RecepcionDocto.aspx?IDDocumentoIngreso=' + document.Form1.txtDocto.value" />
    Peso pallet <asp:TextBox id="txtPesoPallet" runat="server" />
    Peso tarima <asp:TextBox id="txtPesoTarima" runat="server" />
    Peso tara <asp:TextBox id="txtPesoTara" runat="server" />
    Cajas por pallet <asp:TextBox id="txtCajasPorPallet" runat="server" />
    Cantidad sin destino <asp:TextBox id="txtCantidadSinDestino" runat="server" />
</form>
</body>
</html>
