<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Producto_ABC" %>
<html>
<head><title>Producto_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombre" runat="server" />
    <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" />
    <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" />
    <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" />
    <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" />
    <asp:TextBox id="txtIDUnidadProducto" runat="server" />
    <asp:TextBox id="txtIDUnidadMedidaIngreso" runat="server" />
    <asp:TextBox id="txtIDUnidadMedidaSalida" runat="server" />
    <asp:TextBox id="txtIDDefinicionAlmacenaje" runat="server" />
    <asp:TextBox id="txtNombreDefinicionAlmacenaje" runat="server" />
    <asp:TextBox id="txtIDCaducidad" runat="server" />
    <asp:TextBox id="txtDiasReanalisis" runat="server" />
    <asp:TextBox id="txtDiasCaducidad" runat="server" />
    <input type="button" value="Unidad" id="cmdUnidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UnidadProducto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="cmdCaducidad" id="cmdCaducidad" runat="server" />
    <asp:TextBox id="txtIDRotacionABC" runat="server" />
    <asp:TextBox id="txtNombreRotacionABC" runat="server" />
    <asp:TextBox id="txtIDUnidadCubicacion" runat="server" />
    <asp:TextBox id="txtNombreUnidadCubicacion" runat="server" />
    <input type="submit" value="cmdUnidadCubicacion" id="cmdUnidadCubicacion" runat="server" />
    <asp:TextBox id="txtPeso" runat="server" />
    <asp:TextBox id="txtLargo" runat="server" />
    <asp:TextBox id="txtAncho" runat="server" />
    <asp:TextBox id="txtAlto" runat="server" />
    <asp:TextBox id="txtVolumen" runat="server" />
    <asp:TextBox id="txtCostoAlmacen" runat="server" />
    <asp:TextBox id="txtCostoUnitario" runat="server" />
    <asp:TextBox id="txtEAN13" runat="server" />
    <asp:TextBox id="txtDUN14" runat="server" />
    <asp:TextBox id="txtUPC128" runat="server" />
    <asp:TextBox id="txtPesoPieza" runat="server" />
    <asp:TextBox id="txtLargoPieza" runat="server" />
    <asp:TextBox id="txtAnchoPieza" runat="server" />
    <asp:TextBox id="txtAltoPieza" runat="server" />
    <asp:TextBox id="txtVolumenPieza" runat="server" />
    <asp:TextBox id="txtLeyenda" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:DropDownList id="ddlEtiqueta" runat="server" />
    <input type="submit" value="cmdTipo" id="cmdTipo" runat="server" />
    <input type="submit" value="cmdGrupo" id="cmdGrupo" runat="server" />
    <input type="submit" value="cmdLinea" id="cmdLinea" runat="server" />
    <input type="submit" value="cmdDefinicion" id="cmdDefinicion" runat="server" />
    <input type="submit" value="cmdRotacionABC" id="cmdRotacionABC" runat="server" />
    <input type="submit" value="cmdDivision" id="cmdDivision" runat="server" />
    <input type="submit" value="cmdFamilia" id="cmdFamilia" runat="server" />
    <asp:DropDownList id="ddlSeEmpaca" runat="server" />
    <asp:CheckBox id="chkCriterioAlmacenaje" runat="server" AutoPostBack="True" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    <asp:Label id="Label9" runat="server" />
    <asp:Label id="Label10" runat="server" />
    <asp:Label id="Label11" runat="server" />
    <asp:Label id="Label4" runat="server" />
    <asp:TextBox id="txtEspecie" runat="server" />
    <asp:TextBox id="txtVariedad" runat="server" />
    <asp:TextBox id="txtCalibre" runat="server" />
    <asp:TextBox id="txtCategoria" runat="server" />
    <asp:TextBox id="txtOrigen" runat="server" />
    <asp:DropDownList id="ddlProductoActivo" runat="server" />
</form>
</body>
</html>
