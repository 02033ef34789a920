<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.CriterioEmpaque_ABC" %>
<html>
<head><title>Criterio de empaque</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de empaque <asp:TextBox id="txtIDTipoEmpaque" runat="server" />
    <input type="button" value="Tipo de empaque" id="cmdTipoEmpaque" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoEmpaque', 'TipoEmpaque')" />
    <asp:TextBox id="txtNombreTipoEmpaque" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Mezclar producto <asp:DropDownList id="ddlMezclarProducto" runat="server" />
    Mezclar lote <asp:DropDownList id="ddlMezclarLote" runat="server" />
    Mezclar estado de calidad <asp:DropDownList id="ddlMezclarEstadoCalidad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioEmpaque.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/CriterioEmpaque.aspx'" />
</form>
</body>
</html>
