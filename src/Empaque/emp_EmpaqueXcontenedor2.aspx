<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.emp_EmpaqueXcontenedor2" %>
<html>
<head><title>Empaque por contenedor</title></head>
<body>
<form id="Form1" runat="server">
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" />
    <input type="button" value="Bodega" id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestraEscaneo" runat="server" />
    <input type="submit" value="Etiqueta maestra" id="cmdEtiqMaestraEscaneo" runat="server" />
    Embarque <asp:TextBox id="txtIDEmbarque" runat="server" />
    Etiquetas maestras <asp:ListBox id="ListBox1" runat="server" />
    Destinos <asp:DropDownList id="dpDestinos" runat="server" AutoPostBack="True" />
    Zona <asp:TextBox id="txtIDZona" runat="server" />
    <asp:TextBox id="txtNombreZona" runat="server" />
    Etiqueta empaque <asp:TextBox id="txtEtiquetaEmpaque" runat="server" />
    Tipo de contenedor <asp:TextBox id="txtIDTipoContenedor" runat="server" />
    <asp:TextBox id="txtNombreTipoContenedor" runat="server" />
    <input type="button" value="Tipo de contenedor" id="cmdTipoContenedor" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoContenedor', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    Impresora <asp:DropDownList id="ddlIDImpresora" runat="server" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <input type="submit" value="Aplica filtro" id="cmdAplicaFiltro" runat="server" />
    <asp:Button id="cmdImprimeEtiquetas" runat="server" Text="Imprime etiquetas" />
    <input type="submit" value="Empaque" id="cmdEmpaque" runat="server" />
    <asp:Label id="lblMensajeFinEmpaque" runat="server" />
    <asp:Label id="LblSubtitulos" runat="server" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="Producto" HeaderText="Producto" SortExpression="Producto" />
            <asp:BoundColumn DataField="IDTC" HeaderText="IDTC" SortExpression="IDTC" />
            <asp:BoundColumn DataField="TipoContenedor" HeaderText="TipoContenedor" SortExpression="TipoContenedor" />
            <asp:BoundColumn DataField="Surtida" HeaderText="Surtida" SortExpression="Surtida" />
            <asp:BoundColumn DataField="Empacada" HeaderText="Empacada" SortExpression="Empacada" />
            <asp:BoundColumn DataField="Porcentaje" HeaderText="Porcentaje" SortExpression="Porcentaje" />
        </Columns>
    </asp:DataGrid>
    Producto a desempacar <asp:TextBox id="txtDesempacaProducto" runat="server" />
    <input type="submit" value="Desempaca" id="cmdDesempaca" runat="server" />
    <input type="button" value="Regresar" id="Button3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblSort" runat="server" Visible="False" />
    Etiqueta maestra <asp:TextBox id="txtEtiquetaMaestra" runat="server" AutoPostBack="True" />
    Documento de salida <asp:DropDownList id="ddlIDDocumentoSalida" runat="server" AutoPostBack="True" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" />
    Tipo de salida <asp:TextBox id="txtIDTipoSalida" runat="server" />
    <asp:TextBox id="txtNombreTipoSalida" runat="server" />
    Usuario <asp:Label id="lblUsuario" runat="server" />
    <input type="button" value="Regresar" id="cmdRegresar3" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexManejoFisico.aspx'" />
    <asp:Label id="lblArregloProductos" runat="server" />
    <asp:Label id="lblArregloProductos2" runat="server" />
    <asp:Label id="lblCantidad" runat="server" />
    <asp:Label id="lblConfirmaProductoEmpaque" runat="server" />
    <asp:Label id="lblConfirmaDatos" runat="server" />
    <asp:Label id="lblCargaCamion" runat="server" />
    <asp:Label id="lblIDEstadoRegistroSurtido" runat="server" />
    <asp:Label id="lblCantidadProducto" runat="server" />
    <asp:Label id="lblIDProducto" runat="server" />
    <asp:Label id="lblCantidadTotal" runat="server" />
    <asp:Label id="Cantidad" runat="server" />
    <asp:Label id="lblCantidadMenor" runat="server" />
    <asp:Label id="lblPesoValores" runat="server" />
    <asp:Label id="lblIDEmbarque" runat="server" />
    <asp:Label id="lblIDDetalleEmbarque" runat="server" />
    <asp:Label id="lblIDTipoSalida" runat="server" />
    <input type="submit" value="Genera etiquetas" id="cmdGeneraEtiquetas" runat="server" />
    <input type="submit" value="Etiqueta maestra" id="cmdEtiqMaestra" runat="server" />
    <asp:Label id="lblDestino" runat="server" />
</form>
</body>
</html>
