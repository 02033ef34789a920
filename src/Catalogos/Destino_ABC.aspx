<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Destino_ABC" %>
<html>
<head><title>Destino_ABC</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtIDTipoDestino" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <asp:TextBox id="txtNombre" runat="server" />
    <asp:TextBox id="txtRazonSocial" runat="server" />
    <asp:TextBox id="txtIDPrioridad" runat="server" />
    <asp:TextBox id="txtNombrePrioridad" runat="server" />
    <asp:TextBox id="txtIDZona" runat="server" />
    <asp:TextBox id="txtNombreZona" runat="server" />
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
    <asp:TextBox id="txtNota1" runat="server" />
    <asp:TextBox id="txtNota2" runat="server" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="cmdAceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="cmdBorrar" id="cmdBorrar" runat="server" />
    <input type="submit" value="cmdRegresar" id="cmdRegresar" runat="server" />
    <input type="submit" value="cmdRegresar3" id="cmdRegresar3" runat="server" />
    <input type="submit" value="cmdPrioridad" id="cmdPrioridad" runat="server" />
    <input type="submit" value="cmdZona" id="cmdZona" runat="server" />
    <input type="submit" value="cmdTipo" id="cmdTipo" runat="server" />
    <asp:TextBox id="txtContacto" runat="server" />
    <asp:TextBox id="txtClienteDestinoID" runat="server" />
    <asp:TextBox id="txtClienteDestinoDesc" runat="server" />
    <asp:TextBox id="txtDiasCaducidad" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <input type="submit" value="cmdCompania" id="cmdCompania" runat="server" />
</form>
</body>
</html>
