<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoSalida_ABC" %>
<html>
<head><title>Tipo de salida</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de salida <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Fraccionar <asp:DropDownList id="ddlFraccionar" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoSalida.aspx'" />
    <input type="button" value="Regresar" id="Button1" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoSalida.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoSalida.aspx'" />
</form>
</body>
</html>
