<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.LineaTransporte_ABC" %>
<html>
<head><title>Línea de transporte</title></head>
<body>
<form id="Form1" runat="server">
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/LineaTransporte.aspx'" />
    Línea transporte <asp:TextBox id="txtIDLineaTransporte" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Razón social <asp:TextBox id="txtRazonSocial" runat="server" />
    RFC <asp:TextBox id="txtRFC" runat="server" />
    Calle número <asp:TextBox id="txtCalleNumero" runat="server" />
    Colonia población <asp:TextBox id="txtColoniaPoblacion" runat="server" />
    Delegación municipio <asp:TextBox id="txtDelegacionMunicipio" runat="server" />
    Estado federativo <asp:TextBox id="txtEstadoFederativo" runat="server" />
    País <asp:TextBox id="txtPais" runat="server" />
    Código postal <asp:TextBox id="txtCodigoPostal" runat="server" />
    Lada <asp:TextBox id="txtLada" runat="server" />
    Teléfono 1 <asp:TextBox id="txtTelefono1" runat="server" />
    Teléfono 2 <asp:TextBox id="txtTelefono2" runat="server" />
    Fax <asp:TextBox id="txtFax" runat="server" />
    Correo electrónico <asp:TextBox id="txtCorreoElectronico" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/LineaTransporte.aspx'" />
    Contacto <asp:TextBox id="txtContacto" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
</form>
</body>
</html>
