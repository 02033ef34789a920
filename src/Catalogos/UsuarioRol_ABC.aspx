<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.UsuarioRol_ABC" %>
<html>
<head><title>Rol de usuario</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    Usuario <asp:TextBox id="txtIDUsuario" runat="server" /> <asp:TextBox id="txtNombreUsuario" runat="server" />
    <input type="button" value="..." id="cmdUsuario" runat="server" onclick="window.open('comm_Usuario.aspx')" />
    Rol <asp:TextBox id="txtIDRol" runat="server" /> <asp:TextBox id="txtNombreRol" runat="server" />
    <input type="button" value="..." id="cmdRol" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Rol')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='UsuarioRol.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='UsuarioRol.aspx'" />
</form>
</body>
</html>
