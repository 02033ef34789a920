<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.diag_ProdSinCriterioSurtidoA" %>
<html>
<head><title>Criterio de surtido del producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Aplica tipo de contenedor <asp:DropDownList id="ddlAplicaTipoContenedor" runat="server" />
    Tipo de contenedor obligatorio <asp:DropDownList id="ddlTipoContenedorObligatorio" runat="server" />
    Aplica estado de calidad <asp:DropDownList id="ddlAplicaEstadoCalidad" runat="server" />
    Estado de calidad obligatorio <asp:DropDownList id="ddlEstadoCalidadObligatorio" runat="server" />
    Aplica lote <asp:DropDownList id="ddlAplicaLote" runat="server" />
    Lote obligatorio <asp:DropDownList id="ddlLoteObligatorio" runat="server" />
    Tipo de lote <asp:DropDownList id="ddlTipoLote" runat="server" />
    Aplica armado <asp:DropDownList id="ddlAplicaArmado" runat="server" />
    Armado obligatorio <asp:DropDownList id="ddlArmadoObligatorio" runat="server" />
    Aplica caducidad <asp:DropDownList id="ddlAplicaCaducidad" runat="server" />
    Caducidad obligatoria <asp:DropDownList id="ddlCaducidadObligatoria" runat="server" />
    Días de caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    Genera movimiento de piezas <asp:DropDownList id="ddlGeneraMovPiezas" runat="server" />
    Verifica producto en surtido <asp:DropDownList id="ddlVerificaProductoSurtido" runat="server" />
    Verifica producto en carga <asp:DropDownList id="ddlVerificaProductoCarga" runat="server" />
    Pesar <asp:DropDownList id="ddlPesar" runat="server" />
    Porcentaje de cancelación <asp:TextBox id="txtPorcentajeCancelacion" runat="server" />
    Porcentaje de surtido adicional <asp:TextBox id="txtPorcentajeSurtidoAdicional" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtido.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Diagnostico/diag_ProdSinCriterioSurtido.aspx'" />
</form>
</body>
</html>
