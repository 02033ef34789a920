<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.sld_SurtidoContenedorSC" %>
<html>
<head><title>Surtido de contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar1" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_SurtidoContenedor.aspx'" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Pallet <asp:TextBox id="txtIDConjunto" runat="server" ReadOnly="True" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" style="display:none" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" ReadOnly="True" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    Cantidad <asp:TextBox id="txtCantidad" runat="server" />
    Tipo de salida <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <input type="button" value="Tipo de salida" id="cmdTipoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida', 'TipoSalida', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" ReadOnly="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    Documento referencia <asp:TextBox id="txtDoctoReferencia" runat="server" />
    <asp:Label id="lblPlacas" runat="server" Text="Placas" />
    <asp:TextBox id="txtPlacas" runat="server" />
    <asp:Label id="lblAnden" runat="server" Text="Andén" />
    <asp:TextBox id="txtIDAnden" runat="server" />
    <input type="button" value="Andén" id="cmdAnden" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Anden&IDBodega=' + document.Form1.txtIDBodega.value, 'Anden', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreAnden" runat="server" ReadOnly="True" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Salidas/sld_SurtidoContenedor.aspx'" />
</form>
</body>
</html>
