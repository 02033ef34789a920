<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.doc_SalidaPalletXDestino" %>
<html>
<head><title>Documento de Salida de Pallet/Contenedor</title></head>
<body>
<form id="Form1" runat="server">
    <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDContenedor" HeaderText="Contenedor" SortExpression="IDContenedor" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="Producto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="DocumentoAlternativo" HeaderText="Documento Alternativo" SortExpression="DocumentoAlternativo" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="Nombre" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" SortExpression="Cantidad" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="Ubicacion" SortExpression="IDUbicacion" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="Destino" SortExpression="IDDestino" />
            <asp:TemplateColumn HeaderText="Seleccionar">
                <ItemTemplate> <asp:CheckBox id="Checkbox2" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
            <asp:HyperLinkColumn Text="Contenido" DataNavigateUrlField="IDContenedor" DataNavigateUrlFormatString="doc_DetalleContenedorSalida.aspx?IDContenedor={0}" />
            <asp:TemplateColumn HeaderText="Cobro Doble">
                <ItemTemplate> <asp:CheckBox id="ckbCobroDoble" runat="server" /> </ItemTemplate>
            </asp:TemplateColumn>
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblSort" runat="server" Visible="False" />
    <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" />
    <input type="submit" value="Aplicar" id="cmdAceptar" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar2" runat="server" onclick="history.back()" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="history.back()" />
    <input type="button" value="..." id="cmdDestino" runat="server" />
    <input type="submit" value="Generar Salida" id="cmdGeneraSalida" runat="server" />
    <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    <asp:TextBox id="txtClienteDestinoID" runat="server" />
    <asp:TextBox id="txtClienteDestinoDesc" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <asp:TextBox id="txtIDConjunto" runat="server" />
    <input type="button" value="..." id="cmdConjunto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtIDContenedor" runat="server" />
    <input type="button" value="..." id="cmdContenedor" runat="server" />
    <asp:TextBox id="txtIDUbicacion" runat="server" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" />
    <asp:TextBox id="txtIDOrigen" runat="server" />
    <input type="button" value="..." id="cmdOrigen" runat="server" />
    <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    <input type="button" value="..." id="cmdDocumentoReferencia" runat="server" />
    <asp:TextBox id="txtNombreEdoCalidad" runat="server" />
    <asp:TextBox id="txtIDEdoCalidad" runat="server" />
    <input type="button" value="..." id="cmdEdoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <asp:TextBox id="txtNombreDestinoSalida" runat="server" />
    <asp:TextBox id="txtIDDestinoSalida" runat="server" />
    <input type="button" value="..." id="cmdDestinoSalida" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <input type="button" value="..." id="cmdTipoSalida" runat="server" />
    <asp:TextBox id="txtIDTipoBackorder" runat="server" />
    <asp:TextBox id="txtNombreTipoBackorder" runat="server" />
    <input type="submit" value="Generar Salida" id="cmdGeneraSalida1" runat="server" />
    <asp:TextBox id="txtIDDocumentoSalida" runat="server" />
</form>
</body>
</html>
