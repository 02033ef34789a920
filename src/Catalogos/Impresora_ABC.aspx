<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Impresora_ABC" %>
<html>
<head><title>Impresora</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Impresora <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Puerto <asp:TextBox id="txtPuerto" runat="server" />
    Dirección IP <asp:TextBox id="txtDireccionIP" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Impresora.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Impresora.aspx'" />
</form>
</body>
</html>
