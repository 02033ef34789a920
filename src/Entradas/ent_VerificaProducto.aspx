<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_VerificaProducto" %>
<html>
<head><title>Verificación de producto</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Compania <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:Label id="lblEstadoCalidad" runat="server" Text="Estado calidad" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:Label id="lblLoteFabricante" runat="server" Text="Lote fabricante" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" Text="Lote proveedor" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    Conjunto <asp:TextBox id="txtIDConjunto" runat="server" />
    <asp:Label id="lblLoteInterno" runat="server" Text="Lote interno" />
    <asp:TextBox id="txtLoteInterno" runat="server" />
    Documento ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:Label id="lblCajaXConjunto" runat="server" Text="Caja x conjunto" />
    <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:Label id="lblUnidadXCaja" runat="server" Text="Unidad x caja" />
    <asp:Label id="lblProducto" runat="server" Text="Producto" />
    Verifica estado calidad <asp:TextBox id="txtVerificaEstadoCalidad" runat="server" />
    Verifica lote fabricante <asp:TextBox id="txtVerificaLoteFabricante" runat="server" />
    Verifica lote proveedor <asp:TextBox id="txtVerificaLoteProveedor" runat="server" />
    Verifica lote interno <asp:TextBox id="txtVerificaLoteInterno" runat="server" />
    Verifica armado <asp:TextBox id="txtVerificaArmado" runat="server" />
    Verifica producto <asp:TextBox id="txtVerificaProducto" runat="server" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Lote interno conjunto <asp:TextBox id="txtLoteInternoConjunto" runat="server" />
    Caja x conjunto conjunto <asp:TextBox id="txtCajaXConjuntoConjunto" runat="server" />
    Unidad x caja conjunto <asp:TextBox id="txtUnidadXCajaConjunto" runat="server" />
    Producto conjunto <asp:TextBox id="txtIDProductoConjunto" runat="server" />
    Docto <asp:TextBox id="txtDocto" runat="server" />
    Detalle ingreso <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    Regreso <asp:TextBox id="txtRegreso" runat="server" />
    Ubicacion automatica <asp:TextBox id="txtUbicacionAutomatica" runat="server" />
    Confirmacion automatica <asp:TextBox id="txtConfirmacionAutomatica" runat="server" />
    Ingreso <asp:TextBox id="txtIngreso" runat="server" />
    Caja conjunto <asp:TextBox id="txtCajaConjunto" runat="server" />
    Porcentaje recibo adicional <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" />
    Pesar producto <asp:TextBox id="txtPesarProducto" runat="server" />
    Tipo ingreso <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    Pesar <asp:TextBox id="txtPesar" runat="server" />
    Cantidad conjunto <asp:TextBox id="txtCantidadConjunto" runat="server" />
    <asp:Label id="lblFechaCaducidad" runat="server" Text="Fecha caducidad" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    Verifica fecha caducidad <asp:TextBox id="txtVerificaFechaCaducidad" runat="server" />
    Nombre producto <asp:TextBox id="txtNombreProducto" runat="server" />
    Dias caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    Preverificacion <asp:TextBox id="txtPreverificacion" runat="server" />
    <asp:Label id="lblVerificacion" runat="server" Text="Verificacion" />
    Aplica preverificacion <asp:TextBox id="txtAplicaPreverificacion" runat="server" />
    <input type="button" value="Cancelar" id="cmdCancelar" runat="server" onclick="history.back()" />
    <input type="submit" value="Cancelar pallet" id="cmdCancelarPallet" runat="server" />
</form>
</body>
</html>
