<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionInventarioEtiq_ABC" %>
<html>
<head><title>Etiqueta de inventario por bodega y compañía</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    Nombre bodega <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    Nombre compañía <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionInventarioEtiq.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionInventarioEtiq.aspx'" />
    Etiqueta <asp:TextBox id="txtIDEtiqueta" runat="server" />
    Nombre etiqueta <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    <input type="button" value="Tipo etiqueta" id="cmdTipoEtiqueta" runat="server" style="display:none" />
    Tipo inventario <asp:TextBox id="txtIDTipoInventario" runat="server" />
    Nombre tipo inventario <asp:TextBox id="txtNombreTipoInventario" runat="server" ReadOnly="True" />
    <input type="button" value="Tipo inventario" id="cmdTipoInventario" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoInventario')" />
    <input type="button" value="Etiqueta" id="cmdEtiqueta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Etiqueta')" />
</form>
</body>
</html>
