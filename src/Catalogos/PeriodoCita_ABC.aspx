<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PeriodoCita_ABC" %>
<html>
<head><title>Periodo de cita</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Periodo <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Día <asp:DropDownList id="ddlDia" runat="server" />
    Hora <asp:TextBox id="txtHora" runat="server" />
    Minuto <asp:TextBox id="txtMinuto" runat="server" />
    Segundo <asp:TextBox id="txtSegundo" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/PeriodoCita.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/PeriodoCita.aspx'" />
</form>
</body>
</html>
