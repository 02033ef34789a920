<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionUbicacionEtiq_ABC" %>
<html>
<head><title>Configuración de etiqueta de ubicación</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Uso de ubicación <asp:TextBox id="txtIDUsoUbicacion" runat="server" />
    <input type="button" value="Uso de ubicación" id="cmdUsoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=UsoUbicacion')" />
    <asp:TextBox id="txtNombreUsoUbicacion" runat="server" ReadOnly="True" />
    Tipo de ubicación <asp:TextBox id="txtIDTipoUbicacion" runat="server" />
    <input type="button" value="Tipo de ubicación" id="cmdTipoUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoUbicacion')" />
    <asp:TextBox id="txtNombreTipoUbicacion" runat="server" ReadOnly="True" />
    Etiqueta <asp:TextBox id="txtIDEtiqueta" runat="server" />
    <input type="button" value="Etiqueta" id="cmdEtiqueta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Etiqueta')" />
    <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionUbicacionEtiq.aspx'" />
</form>
</body>
</html>
