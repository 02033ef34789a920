<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Caducidad_ABC" %>
<html>
<head><title>Caducidad</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Caducidad <asp:TextBox id="txtID" runat="server" />
    Días de reanálisis <asp:TextBox id="txtDiasReanalisis" runat="server" />
    Días de caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Caducidad.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Caducidad.aspx'" />
</form>
</body>
</html>
