<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ent_RecepcionPartida" %>
<html>
<head><title>ent_RecepcionPartida</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtDocto" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:TextBox id="txtFacturaOriginal" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <asp:TextBox id="txtCantidad" runat="server" />
    <asp:TextBox id="txtProductoID" runat="server" />
    <asp:TextBox id="txtProductoDesc" runat="server" />
    <asp:TextBox id="txtIDDetalleIngreso" runat="server" />
    <asp:Label id="lblLoteProveedor" runat="server" />
    <asp:Label id="lblLoteFabricante" runat="server" />
    <asp:Label id="lblFacturaOriginal" runat="server" />
    <asp:Label id="lblNumeroPartidaOriginal" runat="server" />
    <asp:TextBox id="txtNumeroPartidaOriginal" runat="server" />
    <asp:Label id="lblEstadoCalidad" runat="server" />
    <asp:Label id="lblTipoContenedor" runat="server" />
    <asp:DropDownList id="ddlEstadoCalidad" runat="server" AutoPostBack="True" />
    <asp:DropDownList id="ddlTipoContenedor" runat="server" AutoPostBack="True" />
    <asp:Label id="lblArmado" runat="server" />
    <asp:DropDownList id="ddlArmado" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtIDArmado" runat="server" />
    <asp:TextBox id="txtUbicacionAutomatica" runat="server" />
    <asp:TextBox id="txtConfirmacionAutomatica" runat="server" />
    <asp:TextBox id="txtVerificacionAutomatica" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtIDTipoIngreso" runat="server" />
    <asp:TextBox id="txtIDNivelImpresionEtiqueta" runat="server" />
    <asp:DropDownList id="ddlBodega" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtIDCondicionIngreso" runat="server" />
    <asp:TextBox id="txtSolicitaEstadoCalidad" runat="server" />
    <asp:TextBox id="txtSolicitaTipoContenedor" runat="server" />
    <asp:TextBox id="txtSolicitaArmado" runat="server" />
    <asp:TextBox id="txtSolicitaLoteFabricante" runat="server" />
    <asp:TextBox id="txtSolicitaLoteProveedor" runat="server" />
    <asp:TextBox id="txtSolicitaFacturaOriginal" runat="server" />
    <asp:TextBox id="txtPesar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <asp:TextBox id="txtPorcentajeReciboAdicional" runat="server" />
    <asp:TextBox id="txtCantidadDetalle" runat="server" />
    <asp:TextBox id="txtCantidadRecibida" runat="server" />
    <asp:Label id="lblFechaCaducidad" runat="server" />
    <asp:Label id="lblObservacion" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <asp:TextBox id="txtSolicitaFechaCaducidad" runat="server" />
    <asp:TextBox id="txtSolicitaObservacion" runat="server" />
    <asp:DropDownList id="ddlNivelImpresion" runat="server" />
    <asp:TextBox id="txtPesarProducto" runat="server" />
    <asp:Label id="lblFechaFactura" runat="server" />
    <asp:TextBox id="txtFechaFactura" runat="server" />
    <asp:TextBox id="txtSolicitaFechaFactura" runat="server" />
    <asp:TextBox id="txtEsSupervisor" runat="server" />
    <asp:TextBox id="txtDistribucionIngreso" runat="server" />
    <asp:TextBox id="txtDiasCaducidad" runat="server" />
    <asp:TextBox id="txtVerificaFechaCaducidad" runat="server" />
    <asp:TextBox id="Textbox1" runat="server" />
    <asp:TextBox id="txtIngresoConPesos" runat="server" />
    <asp:Label id="lblCantidad" runat="server" />
    <asp:TextBox id="txtSolicitaUnDato" runat="server" />
    <asp:Label id="lblCajaXConjunto" runat="server" />
    <asp:Label id="lblUnidadXCaja" runat="server" />
    <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:TextBox id="txtUnidadProducto" runat="server" />
    <asp:TextBox id="txtVerificacionConCajas" runat="server" />
    <asp:TextBox id="txtFactorIngresoAlmacen" runat="server" />
    <asp:DropDownList id="ddlIDImpresora" runat="server" />
    <asp:Label id="lblNota1" runat="server" />
    <asp:Label id="lblNota2" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
</form>
</body>
</html>
