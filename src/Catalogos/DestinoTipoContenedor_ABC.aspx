<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.DestinoTipoContenedor_ABC" %>
<html>
<head><title>Tipo de contenedor por destino</title></head>
<body>
<form id="Form1" runat="server">
    Tipo contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    Nombre tipo contenedor <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/DestinoTipoContenedor.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/DestinoTipoContenedor.aspx'" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    Nombre destino <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" />
    <input type="button" value="Tipo contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
</form>
</body>
</html>
