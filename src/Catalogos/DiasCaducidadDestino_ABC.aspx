<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.DiasCaducidadDestino_ABC" %>
<html>
<head><title>Días de caducidad por destino</title></head>
<body>
<form id="Form1" runat="server">
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Nombre destino <asp:TextBox id="txtNombreDestino" runat="server" />
    Tipo salida <asp:TextBox id="txtIDTipoSalida" runat="server" />
    Nombre tipo salida <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/DiasCaducidadDestino.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/DiasCaducidadDestino.aspx'" />
    <input type="button" value="Prioridad" id="cmdPrioridad" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    <input type="button" value="Tipo salida" id="cmdTipoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Días caducidad <asp:TextBox id="txtDiasCaducidad" runat="server" />
</form>
</body>
</html>
