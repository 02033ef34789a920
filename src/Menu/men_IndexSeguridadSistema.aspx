<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexSeguridadSistema" %>
<html>
<head><title>Seguridad del sistema</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Catalogos/Usuario.aspx">Usuarios</a></li>
        <li><a href="/LORSANIX/Catalogos/UsuarioRol.aspx">Roles de usuario</a></li>
        <li><a href="/LORSANIX/Catalogos/UsuarioBodegaCompania.aspx">Usuario Bodega Compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/PermisoBodega.aspx">Permisos de bodega</a></li>
        <li><a href="/LORSANIX/Catalogos/PermisoNave.aspx">Permisos por nave</a></li>
        <li><a href="/LORSANIX/Catalogos/Permiso.aspx">Permisos a rol</a></li>
        <li><a href="/LORSANIX/Catalogos/Modulo.aspx">Módulos</a></li>
        <li><a href="/LORSANIX/Catalogos/EntidadABC.aspx?Entidad=Rol">Roles</a></li>
    </ul>
</form>
</body>
</html>
