<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.EntidadABC_ABC" %>
<html>
<head><title>Catálogo</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTitulo" runat="server" />
    <asp:Label id="lblNombreTabla" runat="server" Visible="False" />
    <asp:Label id="lblNombreCampo" runat="server" Visible="False" />
    <asp:TextBox id="txtNombreTabla" runat="server" Visible="False" />
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Identificador <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='EntidadABC.aspx' + location.search" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='EntidadABC.aspx' + location.search" />
</form>
</body>
</html>
