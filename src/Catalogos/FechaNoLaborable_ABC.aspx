<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.FechaNoLaborable_ABC" %>
<html>
<head><title>Fecha no laborable</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Fecha no laborable <asp:TextBox id="txtID" runat="server" />
    Fecha <asp:TextBox id="txtFechaNoLaborable" runat="server" />
    <input type="button" value="..." id="cmdFechaNoLaborable" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/FechaNoLaborable.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/FechaNoLaborable.aspx'" />
</form>
</body>
</html>
