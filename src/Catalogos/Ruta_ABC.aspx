<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Ruta_ABC" %>
<html>
<head><title>Ruta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Ruta <asp:TextBox id="txtID" runat="server" />
    Tipo <asp:DropDownList id="ddlTipo" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <asp:CheckBox id="chkCostoRuta" runat="server" AutoPostBack="True" Enabled="False" Text="Costo de ruta" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Ruta.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Ruta.aspx'" />
</form>
</body>
</html>
