<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Volumen_ABC" %>
<html>
<head><title>Volumen</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" /><br />
    ID: <asp:TextBox id="txtID" runat="server" /><br />
    Lado frontal: <asp:TextBox id="txtLadoFrontal" runat="server" /><br />
    Altura: <asp:TextBox id="txtAltura" runat="server" /><br />
    Profundidad: <asp:TextBox id="txtProfundidad" runat="server" /><br />
    Volumen: <asp:TextBox id="txtVolumen" runat="server" /><br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Volumen.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Volumen.aspx'" />
</form>
</body>
</html>
