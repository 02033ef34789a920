<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_DoctoCruceAnden" %>
<html>
<head><title>Cruce de andén</title></head>
<body>
<form id="Form1" runat="server">
    Usuario <asp:Label id="lblUsuario" runat="server" />
    Embarque <asp:TextBox id="txtEmbarque" runat="server" />
    Detalle de embarque <asp:TextBox id="txtDetalleEmbarque" runat="server" />
    <asp:TextBox id="txtIDTipoEmbarque" runat="server" style="display:none" />
    <asp:TextBox id="txtIDEdoCalidadSalida" runat="server" style="display:none" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" disabled="disabled" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Conjunto <asp:TextBox id="txtIDConjunto" runat="server" />
    <input type="button" value="Conjunto" id="cmdConjunto" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="Producto" id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Contenedor <asp:TextBox id="txtIDContenedor" runat="server" />
    <input type="button" value="Contenedor" id="cmdContenedor" runat="server" />
    Ubicación <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="Ubicación" id="cmdUbicacion" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <input type="button" value="Origen" id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen')" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <input type="button" value="Destino" id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino')" />
    Documento referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    <input type="button" value="Documento referencia" id="cmdDocumentoReferencia" runat="server" />
    Estado de calidad <asp:TextBox id="txtIDEdoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEdoCalidad" runat="server" />
    <input type="button" value="Estado de calidad" id="cmdEdoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="submit" value="Aceptar" id="cmdAceptar" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDContenedor" HeaderText="IDContenedor" SortExpression="IDContenedor" />
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" SortExpression="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" SortExpression="IDDestino" />
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="Checkbox2" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
            <asp:HyperLinkColumn Text="Contenido" DataNavigateUrlField="IDContenedor" DataNavigateUrlFormatString="doc_DetalleContenedorSalida.aspx?IDContenedor={0}" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Tipo de salida <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    <input type="button" value="Tipo de salida" id="cmdTipoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoSalida')" />
    Destino de salida <asp:TextBox id="txtIDDestinoSalida" runat="server" />
    <asp:TextBox id="txtNombreDestinoSalida" runat="server" />
    <input type="button" value="Destino de salida" id="cmdDestinoSalida" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino')" />
    Tipo de backorder <asp:TextBox id="txtIDTipoBackorder" runat="server" />
    <asp:TextBox id="txtNombreTipoBackorder" runat="server" />
    Documento de salida <asp:TextBox id="txtIDDocumentoSalida" runat="server" />
    <input type="submit" value="Genera salida" id="cmdGeneraSalida" runat="server" />
    <input type="submit" value="Genera salida" id="cmdGeneraSalida1" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
</form>
</body>
</html>
