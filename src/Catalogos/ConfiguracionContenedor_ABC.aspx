<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.ConfiguracionContenedor_ABC" %>
<html>
<head><title>Configuración de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega')" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <input type="button" value="Tipo de contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor')" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" ReadOnly="True" />
    Etiqueta <asp:TextBox id="txtIDEtiqueta" runat="server" />
    <input type="button" value="Etiqueta" id="cmdEtiqueta" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Etiqueta')" />
    <asp:TextBox id="txtNombreEtiqueta" runat="server" ReadOnly="True" />
    Mezclar origen <asp:DropDownList id="ddlMezclarOrigen" runat="server" />
    Mezclar destino <asp:DropDownList id="ddlMezclarDestino" runat="server" />
    Mezclar estado de calidad <asp:DropDownList id="ddlMezclarEstadoCalidad" runat="server" />
    Asocia armado completo <asp:DropDownList id="ddlAsociaArmadoCompleto" runat="server" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="submit" value="Borrar" id="cmdBorrar" runat="server" disabled="disabled" />
    <input type="button" value="Regresar" id="cmdRegresar" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionContenedor.aspx'" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Catalogos/ConfiguracionContenedor.aspx'" />
</form>
</body>
</html>
