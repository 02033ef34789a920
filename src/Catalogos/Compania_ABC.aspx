<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Compania_ABC" %>
<html>
<head><title>Compañía</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Razón social <asp:TextBox id="txtRazonSocial" runat="server" />
    RFC <asp:TextBox id="txtRFC" runat="server" />
    Nemónico <asp:TextBox id="txtNmonico" runat="server" />
    Calle y número <asp:TextBox id="txtCalleNumero" runat="server" />
    Colonia o población <asp:TextBox id="txtColoniaPoblacion" runat="server" />
    Delegación o municipio <asp:TextBox id="txtDelegacionMunicipio" runat="server" />
    Estado <asp:TextBox id="txtEstadoFederativo" runat="server" />
    País <asp:TextBox id="txtPais" runat="server" />
    Código postal <asp:TextBox id="txtCodigoPostal" runat="server" />
    Lada <asp:TextBox id="txtLada" runat="server" />
    Teléfono 1 <asp:TextBox id="txtTelefono1" runat="server" />
    Teléfono 2 <asp:TextBox id="txtTelefono2" runat="server" />
    Fax <asp:TextBox id="txtFax" runat="server" />
    Correo electrónico <asp:TextBox id="txtCorreoElectronico" runat="server" />
    Contacto <asp:TextBox id="txtContacto" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" TextMode="MultiLine" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    Destinatario WMS <asp:TextBox id="txtDestinatarioWMS" runat="server" />
    Destinatario interfaz <asp:TextBox id="txtDestinatarioInterfaz" runat="server" />
    Logo de la compañía <asp:TextBox id="txtLogoCia" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Compania.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Compania.aspx'" />
</form>
</body>
</html>
