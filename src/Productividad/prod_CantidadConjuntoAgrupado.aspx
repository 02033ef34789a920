<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.prod_CantidadConjuntoAgrupado" %>
<html>
<head><title>Cantidad de conjuntos agrupada</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" ReadOnly="True" />
    Bodega <asp:TextBox id="txtIDBodega" runat="server" />
    <asp:TextBox id="txtNombreBodega" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Documento de ingreso <asp:TextBox id="txtIDDocumentoIngreso" runat="server" />
    Documento de referencia <asp:TextBox id="txtDocumentoReferencia" runat="server" />
    <input type="button" value="..." id="cmdDocumentoReferencia" runat="server" />
    Origen <asp:TextBox id="txtIDOrigen" runat="server" />
    <asp:TextBox id="txtNombreOrigen" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdOrigen" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Origen', 'Origen', 'width=600,height=500,scrollbars=yes')" />
    Destino <asp:TextBox id="txtIDDestino" runat="server" />
    <asp:TextBox id="txtNombreDestino" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdDestino" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Destino', 'Destino', 'width=600,height=500,scrollbars=yes')" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'EstadoCalidad', 'width=600,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto', 'width=600,height=500,scrollbars=yes')" />
    Tipo <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'TipoProducto', 'width=600,height=500,scrollbars=yes')" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'DivisionProducto', 'width=600,height=500,scrollbars=yes')" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'GrupoProducto', 'width=600,height=500,scrollbars=yes')" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'FamiliaProducto', 'width=600,height=500,scrollbars=yes')" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" ReadOnly="True" />
    <input type="button" value="..." id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'LineaVenta', 'width=600,height=500,scrollbars=yes')" />
    Fecha inicial <asp:TextBox id="txtFechaInicial" runat="server" />
    <input type="button" value="..." id="cmdFechaInicial" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaInicial', 'Calendario', 'width=400,height=300')" />
    Fecha final <asp:TextBox id="txtFechaFinal" runat="server" />
    <input type="button" value="..." id="cmdFechaFinal" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Calendario.aspx?Campo=txtFechaFinal', 'Calendario', 'width=400,height=300')" />
    <asp:Label id="lblOpcion" runat="server" Text="Agrupar por" />
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1" Selected="True">Documento</asp:ListItem>
        <asp:ListItem Value="2">Detalle</asp:ListItem>
        <asp:ListItem Value="3">Origen</asp:ListItem>
        <asp:ListItem Value="4">Destino</asp:ListItem>
        <asp:ListItem Value="5">Producto</asp:ListItem>
        <asp:ListItem Value="6">Origen y producto</asp:ListItem>
        <asp:ListItem Value="7">Destino y producto</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDDocumentoIngreso" HeaderText="IDDocumentoIngreso" />
            <asp:BoundColumn DataField="DocumentoReferencia" HeaderText="DocumentoReferencia" />
            <asp:BoundColumn DataField="IDDetalleIngreso" HeaderText="IDDetalleIngreso" />
            <asp:BoundColumn DataField="IDOrigen" HeaderText="IDOrigen" />
            <asp:BoundColumn DataField="NombreOrigen" HeaderText="NombreOrigen" />
            <asp:BoundColumn DataField="IDDestino" HeaderText="IDDestino" />
            <asp:BoundColumn DataField="NombreDestino" HeaderText="NombreDestino" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
            <asp:BoundColumn DataField="Peso" HeaderText="Peso" />
            <asp:BoundColumn DataField="Volumen" HeaderText="Volumen" />
        </Columns>
    </asp:DataGrid>
    Total cantidad <asp:TextBox id="txtTotalCantidad" runat="server" ReadOnly="True" />
    Total peso <asp:TextBox id="txtTotalPeso" runat="server" ReadOnly="True" />
    Total volumen <asp:TextBox id="txtTotalVolumen" runat="server" ReadOnly="True" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="location.href='/LORSANIX/Menu/men_IndexVisualizacion.aspx'" />
</form>
</body>
</html>
