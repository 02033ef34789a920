<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Bodega_ABC" %>
<html>
<head><title>Bodega_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtNombre" runat="server" />
    <asp:TextBox id="txtRazonSocial" runat="server" />
    <asp:TextBox id="txtRFC" runat="server" />
    <asp:TextBox id="txtCalleNumero" runat="server" />
    <asp:TextBox id="txtColoniaPoblacion" runat="server" />
    <asp:TextBox id="txtDelegacionMunicipio" runat="server" />
    <asp:TextBox id="txtEstadoFederativo" runat="server" />
    <asp:TextBox id="txtPais" runat="server" />
    <asp:TextBox id="txtCodigoPostal" runat="server" />
    <asp:TextBox id="txtLada" runat="server" />
    <asp:TextBox id="txtTelefono1" runat="server" />
    <asp:TextBox id="txtTelefono2" runat="server" />
    <asp:TextBox id="txtFax" runat="server" />
    <asp:TextBox id="txtCorreoElectronico" runat="server" />
    <asp:TextBox id="txtObservacion" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNmonico" runat="server" />
    <asp:TextBox id="txtContacto" runat="server" />
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <input type="submit" value="cmdAceptar1" id="cmdAceptar1" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdBorrar1" id="cmdBorrar1" runat="server" />
    <asp:Label id="Label1" runat="server" />
    <asp:Label id="Label2" runat="server" />
    <asp:Label id="Label3" runat="server" />
</form>
</body>
</html>
