<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Producto_ABC" %>
<html>
<head><title>Producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipo" runat="server" ReadOnly="True" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <input type="button" value="División" id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDivision" runat="server" ReadOnly="True" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <input type="button" value="Grupo" id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreGrupo" runat="server" ReadOnly="True" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <input type="button" value="Familia" id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreFamilia" runat="server" ReadOnly="True" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <input type="button" value="Línea" id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    Unidad de producto <asp:TextBox id="txtIDUnidadProducto" runat="server" />
    <input type="button" value="Unidad" id="cmdUnidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UnidadProducto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Unidad de medida de ingreso <asp:TextBox id="txtIDUnidadMedidaIngreso" runat="server" />
    Unidad de medida de salida <asp:TextBox id="txtIDUnidadMedidaSalida" runat="server" />
    Definición de almacenaje <asp:TextBox id="txtIDDefinicionAlmacenaje" runat="server" />
    <input type="button" value="Definición" id="cmdDefinicion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DefinicionAlmacenaje', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDefinicionAlmacenaje" runat="server" ReadOnly="True" />
    Caducidad <asp:TextBox id="txtIDCaducidad" runat="server" />
    <input type="button" value="Caducidad" id="cmdCaducidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Caducidad', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Rotación ABC <asp:TextBox id="txtIDRotacionABC" runat="server" />
    <input type="button" value="Rotación ABC" id="cmdRotacionABC" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=RotacionABC', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreRotacionABC" runat="server" ReadOnly="True" />
    Unidad de cubicación <asp:TextBox id="txtIDUnidadCubicacion" runat="server" />
    <input type="button" value="Unidad de cubicación" id="cmdUnidadCubicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UnidadCubicacion', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreUnidadCubicacion" runat="server" ReadOnly="True" />
    Días de reanálisis <asp:TextBox id="txtDiasReanalisis" runat="server" />
    Días de caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    Peso <asp:TextBox id="txtPeso" runat="server" />
    Largo <asp:TextBox id="txtLargo" runat="server" />
    Ancho <asp:TextBox id="txtAncho" runat="server" />
    Alto <asp:TextBox id="txtAlto" runat="server" />
    Volumen <asp:TextBox id="txtVolumen" runat="server" />
    Costo de almacén <asp:TextBox id="txtCostoAlmacen" runat="server" />
    Costo unitario <asp:TextBox id="txtCostoUnitario" runat="server" />
    EAN 13 <asp:TextBox id="txtEAN13" runat="server" />
    DUN 14 <asp:TextBox id="txtDUN14" runat="server" />
    UPC 128 <asp:TextBox id="txtUPC128" runat="server" />
    Peso pieza <asp:TextBox id="txtPesoPieza" runat="server" />
    Largo pieza <asp:TextBox id="txtLargoPieza" runat="server" />
    Ancho pieza <asp:TextBox id="txtAnchoPieza" runat="server" />
    Alto pieza <asp:TextBox id="txtAltoPieza" runat="server" />
    Volumen pieza <asp:TextBox id="txtVolumenPieza" runat="server" />
    Leyenda <asp:TextBox id="txtLeyenda" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    Etiqueta <asp:DropDownList id="ddlEtiqueta" runat="server" />
    Se empaca <asp:DropDownList id="ddlSeEmpaca" runat="server" />
    <asp:CheckBox id="chkCriterioAlmacenaje" runat="server" AutoPostBack="True" Text="Criterio de almacenaje" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:Label id="Label5" runat="server" />
    <asp:Label id="Label6" runat="server" />
    <asp:Label id="Label9" runat="server" />
    <asp:Label id="Label10" runat="server" />
    <asp:Label id="Label11" runat="server" />
    <asp:Label id="Label4" runat="server" />
    Especie <asp:TextBox id="txtEspecie" runat="server" />
    Variedad <asp:TextBox id="txtVariedad" runat="server" />
    Calibre <asp:TextBox id="txtCalibre" runat="server" />
    Categoría <asp:TextBox id="txtCategoria" runat="server" />
    Origen <asp:TextBox id="txtOrigen" runat="server" />
    Producto activo <asp:DropDownList id="ddlProductoActivo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Producto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Producto.aspx'" />
</form>
</body>
</html>
