<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ArmadoOrigen_ABC" %>
<html>
<head><title>Armado por origen</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Armado <asp:TextBox id="txtIDArmado" runat="server" />
    <input type="button" value="Armado" id="cmdArmado" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Armado.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Cajas por conjunto <asp:TextBox id="txtCajaXConjunto" runat="server" />
    Unidades por caja <asp:TextBox id="txtUnidadXCaja" runat="server" />
    <asp:TextBox id="txtURL" runat="server" style="display:none" />
    <asp:CheckBox id="chkArmado" runat="server" AutoPostBack="True" Text="Armado" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ArmadoOrigen.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ArmadoOrigen.aspx'" />
</form>
</body>
</html>
