<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.TipoProcesoBitacora_ABC" %>
<html>
<head><title>Tipo de proceso de bitácora</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Tipo de proceso <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Activo <asp:DropDownList id="ddlActivo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoProcesoBitacora.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/TipoProcesoBitacora.aspx'" />
</form>
</body>
</html>
