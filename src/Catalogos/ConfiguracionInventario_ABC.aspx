<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionInventario_ABC" %>
<html>
<head><title>ConfiguracionInventario_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" AutoPostBack="True" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDTipoInventario" runat="server" />
    <asp:TextBox id="txtNombreTipoInventario" runat="server" />
    <asp:DropDownList id="ddlSolicitaEstadoCalidad" runat="server" />
    <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    <asp:DropDownList id="ddlSolicitaTipoContenedor" runat="server" />
    <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    <asp:DropDownList id="ddlSolicitaLoteFabricante" runat="server" />
    <asp:TextBox id="txtLoteFabricante" runat="server" />
    <asp:DropDownList id="ddlSolicitaLoteProveedor" runat="server" />
    <asp:TextBox id="txtLoteProveedor" runat="server" />
    <asp:DropDownList id="ddlSolicitaArmado" runat="server" />
    <asp:TextBox id="txtCajaXConjunto" runat="server" />
    <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:DropDownList id="ddlSolicitaFechaCaducidad" runat="server" />
    <asp:TextBox id="txtIDCriterioFechaCaducidad" runat="server" />
    <asp:TextBox id="txtNombreCriterioFechaCaducidad" runat="server" />
    <asp:TextBox id="txtFechaCaducidad" runat="server" />
    <asp:DropDownList id="ddlSolicitaFechaReanalisis" runat="server" />
    <asp:TextBox id="txtIDCriterioFechaReanalisis" runat="server" />
    <asp:TextBox id="txtNombreCriterioFechaReanalisis" runat="server" />
    <asp:TextBox id="txtFechaReanalisis" runat="server" />
    <input type="submit" value="cmdProducto" id="cmdProducto" runat="server" />
    <input type="submit" value="cmdTipoInventario" id="cmdTipoInventario" runat="server" />
    <input type="submit" value="cmdEstadoCalidad" id="cmdEstadoCalidad" runat="server" />
    <input type="submit" value="cmdTipoContenedor" id="cmdTipoContenedor" runat="server" />
    <input type="submit" value="cmdCriterioFechaCaducidad" id="cmdCriterioFechaCaducidad" runat="server" />
    <input type="submit" value="cmdFechaCaducidad" id="cmdFechaCaducidad" runat="server" />
    <input type="submit" value="cmdCriterioFechaReanalisis" id="cmdCriterioFechaReanalisis" runat="server" />
    <input type="submit" value="cmdFechaReanalisis" id="cmdFechaReanalisis" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <asp:Label id="lblLicencia" runat="server" />
    <asp:DropDownList id="ddlInventarioPorPieza" runat="server" />
    <asp:DropDownList id="ddlSegConteo" runat="server" />
</form>
</body>
</html>
