<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.con_EtiquetaContenedor" %>
<html>
<head><title>Etiquetas de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" />
    Número etiquetas <asp:TextBox id="txtNumeroEtiquetas" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    Nombre tipo contenedor <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    Tipo contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <input type="button" value="..." id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
</form>
</body>
</html>
