<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PermisoNave_ABC" %>
<html>
<head><title>Permiso a nave</title></head>
<body>
<form id="Form1" runat="server">
    Usuario conectado: <asp:Label id="lblUsuario" runat="server" />
    <br />Usuario: <asp:TextBox id="txtIDUsuario" runat="server" />
    <input type="button" value="..." id="cmdUsuario" runat="server" onclick="window.open('comm_Usuario.aspx', 'Usuario', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreUsuario" runat="server" ReadOnly="True" />
    <br />Bodega: <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <br />Nave: <asp:TextBox id="txtIDNave" runat="server" />
    <input type="button" value="..." id="cmdNave" runat="server" onclick="window.open('comm_EntidadIDNom.aspx?Entidad=Nave&IDBodega=' + document.getElementById('txtIDBodega').value, 'Nave', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreNave" runat="server" ReadOnly="True" />
    <br />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" onclick="if (!confirm('¿Eliminar el permiso?')) return false;" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='PermisoNave.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='PermisoNave.aspx'" />
</form>
</body>
</html>
