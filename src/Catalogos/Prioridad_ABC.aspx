<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Prioridad_ABC" %>
<html>
<head><title>Prioridad</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Prioridad <asp:TextBox id="txtIDPrioridad" runat="server" />
    Nombre <asp:TextBox id="txtNombrePrioridad" runat="server" />
    <asp:Button id="cmdAceptar" runat="server" Text="Aceptar" />
    <asp:Button id="cmdBorrar" runat="server" Text="Borrar" />
    <asp:Button id="cmdRegresar" runat="server" Text="Regresar" OnClientClick="location.href='/LORSANIX/Catalogos/Prioridad.aspx'; return false;" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Prioridad.aspx'" />
</form>
</body>
</html>
