<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CriterioSurtido_ABC" %>
<html>
<head><title>Criterio de surtido</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Aplica tipo contenedor <asp:DropDownList id="ddlAplicaTipoContenedor" runat="server" />
    Tipo contenedor obligatorio <asp:DropDownList id="ddlTipoContenedorObligatorio" runat="server" />
    Aplica estado calidad <asp:DropDownList id="ddlAplicaEstadoCalidad" runat="server" />
    Aplica lote <asp:DropDownList id="ddlAplicaLote" runat="server" />
    Lote obligatorio <asp:DropDownList id="ddlLoteObligatorio" runat="server" />
    Tipo lote <asp:DropDownList id="ddlTipoLote" runat="server" />
    Aplica armado <asp:DropDownList id="ddlAplicaArmado" runat="server" />
    Armado obligatorio <asp:DropDownList id="ddlArmadoObligatorio" runat="server" />
    Aplica caducidad <asp:DropDownList id="ddlAplicaCaducidad" runat="server" />
    Caducidad obligatoria <asp:DropDownList id="ddlCaducidadObligatoria" runat="server" />
    Días caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    Genera mov piezas <asp:DropDownList id="ddlGeneraMovPiezas" runat="server" />
    Estado calidad obligatorio <asp:DropDownList id="ddlEstadoCalidadObligatorio" runat="server" />
    Verifica producto surtido <asp:DropDownList id="ddlVerificaProductoSurtido" runat="server" />
    Verifica producto carga <asp:DropDownList id="ddlVerificaProductoCarga" runat="server" />
    Pesar <asp:DropDownList id="ddlPesar" runat="server" />
    Porcentaje cancelación <asp:TextBox id="txtPorcentajeCancelacion" runat="server" />
    <asp:TextBox id="txtURL" runat="server" style="display:none" />
    <asp:CheckBox id="chkArmado" runat="server" AutoPostBack="True" Text="Armado" />
    <asp:Label id="Label9" runat="server" />
    <asp:Label id="Label1" runat="server" />
    Porcentaje surtido adicional <asp:TextBox id="txtPorcentajeSurtidoAdicional" runat="server" />
    Surtido con cajas <asp:DropDownList id="ddlSurtidoConCajas" runat="server" />
    Separa lote surtido <asp:DropDownList id="ddlSeparaLoteSurtido" runat="server" />
    Solicita lote surtido <asp:DropDownList id="ddlSolictaLoteSurtido" runat="server" />
    Separa docto surtido <asp:DropDownList id="ddlSeparaDoctoSurtido" runat="server" />
    Número serie empaque <asp:DropDownList id="ddlNumeroSerieEmpaque" runat="server" />
    Solicita lote empaque <asp:DropDownList id="ddlSolicitaLoteEmpaque" runat="server" />
    Series carga <asp:DropDownList id="ddlSeriesCarga" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioSurtido.aspx'" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioSurtido.aspx'" />
</form>
</body>
</html>
