<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.RotacionABC_ABC" %>
<html>
<head><title>Rotación ABC</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Rotación ABC <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Conteo por ciclo <asp:TextBox id="txtConteoXCiclo" runat="server" />
    Dispersión <asp:TextBox id="txtDispersion" runat="server" />
    Trabajo <asp:TextBox id="txtTrabajo" runat="server" />
    Nemónico <asp:TextBox id="txtNmonico" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/RotacionABC.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/RotacionABC.aspx'" />
</form>
</body>
</html>
