<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.Etiqueta_ABC" %>
<html>
<head><title>Etiqueta</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Etiqueta <asp:TextBox id="txtID" runat="server" />
    Nombre <asp:TextBox id="txtNombre" runat="server" />
    Tipo de etiqueta <asp:TextBox id="txtIDTipoEtiqueta" runat="server" />
    <input type="button" value="Tipo de etiqueta" id="cmdTipoEtiqueta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoEtiqueta', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoEtiqueta" runat="server" ReadOnly="True" />
    Servidor <asp:TextBox id="txtIDServidor" runat="server" />
    <input type="button" value="Servidor" id="cmdServidor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Servidor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreServidor" runat="server" ReadOnly="True" />
    Directorio de archivo <asp:TextBox id="txtIDDirectorioArchivo" runat="server" />
    <input type="button" value="Directorio de archivo" id="cmdDirectorioArchivo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DirectorioArchivo', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDirectorioArchivo" runat="server" ReadOnly="True" />
    Extensión <asp:TextBox id="txtExtension" runat="server" />
    Líneas de detalle <asp:TextBox id="txtLineasDetalle" runat="server" />
    <asp:Image id="ImgEtiqueta" runat="server" />
    <input type="button" value="Detalles" id="cmdDetalles" runat="server" disabled="disabled" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/Etiqueta.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/Etiqueta.aspx'" />
</form>
</body>
</html>
