<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexSeguridadSistema" %>
<html>
<head><title>men_IndexSeguridadSistema</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Catalogos/Usuario.aspx">Users</a></li>
        <li><a href="/LORSANIX/Catalogos/UsuarioRol.aspx">User roles</a></li>
        <li><a href="/LORSANIX/Catalogos/UsuarioBodegaCompania.aspx">User access to warehouse/company</a></li>
        <li><a href="/LORSANIX/Catalogos/PermisoBodega.aspx">Warehouse permissions per user</a></li>
        <li><a href="/LORSANIX/Catalogos/PermisoNave.aspx">Building</a></li>
        <li><a href="/LORSANIX/Catalogos/Permiso.aspx">Role permissions</a></li>
        <li><a href="/LORSANIX/Catalogos/Modulo.aspx">Menu/permission structure browser</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=Rol">Roles</a></li>
    </ul>
</form>
</body>
</html>
