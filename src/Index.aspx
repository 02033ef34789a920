<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Index" %>
<html>
<head><title>Index</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtmsg" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <ul class="menu">
        <li><a href="/LORSANIX/Menu/IndexAyuda.aspx">IndexAyuda</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexCatalogo.aspx">men_IndexCatalogo</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexEquipo.aspx">men_IndexEquipo</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexManejoFisico.aspx">men_IndexManejoFisico</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexTransporte.aspx">men_IndexTransporte</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexSeguridadSistema.aspx">men_IndexSeguridadSistema</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexSistema.aspx">men_IndexSistema</a></li>
        <li><a href="/LORSANIX/Menu/men_IndexVisualizacion.aspx">men_IndexVisualizacion</a></li>
        <li><a href="/LORSANIX/Personal/prs_LogOut.aspx">prs_LogOut</a></li>
    </ul>
</form>
</body>
</html>
