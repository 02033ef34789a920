<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Zona_ABC" %>
<html>
<head><title>Zona</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Zona <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Nmonico <asp:TextBox id="txtNmonico" runat="server" />
    Estado <asp:TextBox id="txtNombreEstado" runat="server" />
    Código de área <asp:TextBox id="txtCodigoArea" runat="server" />
    Fraccionar <asp:DropDownList id="ddlFraccionar" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Zona.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Zona.aspx'" />
</form>
</body>
</html>
