<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ClienteDestino_ABC" %>
<html>
<head><title>Cliente destino</title></head>
<body>
<form id="Form1" runat="server">
    Cliente destino <asp:TextBox id="txtIDClienteDestino" runat="server" />
    Tipo destino <asp:TextBox id="txtIDTipoDestino" runat="server" />
    Nombre tipo <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="button" value="Tipo" id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoDestino', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Razón social <asp:TextBox id="txtRazonSocial" runat="server" />
    Prioridad <asp:TextBox id="txtIDPrioridad" runat="server" />
    Nombre prioridad <asp:TextBox id="txtNombrePrioridad" runat="server" />
    <input type="button" value="Prioridad" id="cmdPrioridad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Prioridad', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Zona <asp:TextBox id="txtIDZona" runat="server" />
    Nombre zona <asp:TextBox id="txtNombreZona" runat="server" />
    <input type="button" value="Zona" id="cmdZona" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Zona', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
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
    Contacto <asp:TextBox id="txtContacto" runat="server" />
    Observación <asp:TextBox id="txtObservacion" runat="server" />
    Nota 1 <asp:TextBox id="txtNota1" runat="server" />
    Nota 2 <asp:TextBox id="txtNota2" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ClienteDestino.aspx'" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ClienteDestino.aspx'" />
</form>
</body>
</html>
