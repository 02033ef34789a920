<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.PasilloCajon_ABC" %>
<html>
<head><title>Pasillo de cajón</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Area cajón <asp:TextBox id="txtIDAreaCajon" runat="server" />
    <asp:TextBox id="txtNombreAreaCajon" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdAreaCajon" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=AreaCajon' + '&IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtIDAreaCajonCajon" runat="server" Visible="False" />
    <asp:TextBox id="txtNombreAreaCajonCajon" runat="server" Visible="False" />
    <input type="button" value="..." id="cmdAreaCajonCajon" runat="server" visible="false" />
    Pasillo cajón <asp:TextBox id="txtIDPasilloCajon" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <asp:TextBox id="txtIDPasillo" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='PasilloCajon.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='PasilloCajon.aspx'" />
</form>
</body>
</html>
