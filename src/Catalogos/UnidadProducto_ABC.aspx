<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UnidadProducto_ABC" %>
<html>
<head><title>Unidad de producto</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Unidad de producto <asp:TextBox id="txtID" runat="server" />
    Unidad de medida de ingreso <asp:DropDownList id="ddlUnidadMedidaIngreso" runat="server" />
    Factor de ingreso al almacén <asp:TextBox id="txtFactorIngresoAlmacen" runat="server" />
    Unidad de medida de salida <asp:DropDownList id="ddlUnidadMedidaSalida" runat="server" />
    Factor de salida del almacén <asp:TextBox id="txtFactorSalidaAlmacen" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/UnidadProducto.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/UnidadProducto.aspx'" />
</form>
</body>
</html>
