<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Cajon_ABC" %>
<html>
<head><title>Cajón</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Area cajón <asp:TextBox id="txtIDAreaCajon" runat="server" />
    <asp:TextBox id="txtNombreAreaCajon" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdAreaCajon" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=AreaCajon' + '&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Pasillo cajón <asp:TextBox id="txtIDPasilloCajon" runat="server" />
    <asp:TextBox id="txtNombrePasilloCajon" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdPasilloCajon" runat="server" />
    Lado cajón <asp:TextBox id="txtIDLadoCajon" runat="server" />
    <input type="button" value="..." id="cmdLadoCajon" runat="server" />
    Cajón <asp:TextBox id="txtIDCajon" runat="server" />
    Estado <asp:TextBox id="txtIDEstadoCajon" runat="server" />
    <asp:TextBox id="txtNombreEstadoCajon" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdEstadoCajon" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=EstadoCajon', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreEstadoCajonCajon" runat="server" Visible="False" />
    Bloqueo <asp:TextBox id="txtIDBloqueo" runat="server" />
    <asp:TextBox id="txtNombreBloqueo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBloqueo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bloqueo', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='Cajon.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='Cajon.aspx'" />
</form>
</body>
</html>
