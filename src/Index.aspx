<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Index" %>
<html>
<head><title>Menú principal</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtmsg" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Menu/IndexAyuda.aspx">Menú gráfico</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexCatalogo.aspx">Catálogos</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexEquipo.aspx">Equipos</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexManejoFisico.aspx">Manejo físico</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexTransporte.aspx">Transporte</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexSeguridadSistema.aspx">Seguridad del sistema</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexSistema.aspx">Sistema</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexVisualizacion.aspx">Visualización</a></li>
        <li><a href="/LORSANIX/Personal/prs_LogOut.aspx">Salir del sistema</a></li>
    </ul>
</form>
</body>
</html>
