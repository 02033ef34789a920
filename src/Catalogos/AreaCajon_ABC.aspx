<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.AreaCajon_ABC" %>
<html>
<head><title>Área de cajón</title></head>
<body>
<form id="Form1" runat="server">
    Usuario: <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Area cajón <asp:TextBox id="txtIDAreaCajon" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
    <asp:TextBox id="txtIDAreaCajonCajon" runat="server" Visible="False" />
    <asp:TextBox id="txtIDAreaCajonCajonCajon" runat="server" Visible="False" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='AreaCajon.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='AreaCajon.aspx'" />
</form>
</body>
</html>
