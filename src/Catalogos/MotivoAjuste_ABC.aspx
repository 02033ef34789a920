<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.MotivoAjuste_ABC" %>
<html>
<head><title>Motivo de ajuste</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Motivo de ajuste <asp:TextBox id="txtID" runat="server" />
    Clase <asp:DropDownList id="ddlClase" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/MotivoAjuste.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/MotivoAjuste.aspx'" />
</form>
</body>
</html>
