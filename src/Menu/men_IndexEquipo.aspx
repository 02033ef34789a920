<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.men_IndexEquipo" %>
<html>
<head><title>Equipos</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:ImageButton id="ImgRegresar" runat="server" />
    <asp:ImageButton id="ImgSalirSistema" runat="server" />
    <asp:ImageButton id="Imagebutton1" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Catalogos/BodegaCompaniaEquipo.aspx">Equipos por bodega y compañía</a></li>
        <li><a href="/LORSANIX/Catalogos/Equipo.aspx">Equipos</a></li>
        <li><a href="/LORSANIX/Catalogos/TipoEquipo.aspx">Tipos de equipo</a></li>
        <li><a href="/LORSANIX/Catalogos/NoAccesoTipoEquipo.aspx">No acceso por tipo de equipo</a></li>
        <li><a href="/LORSANIX/Catalogos/EquipoUbicacion.aspx">Ubicaciones de equipo</a></li>
    </ul>
</form>
</body>
</html>
