<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_InventarioCiclicoHist" %>
<html>
<head><title>Histórico de inventario cíclico</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblTimeStamp" runat="server" /><br />
    Nombre del reporte: <asp:TextBox id="txtNombreReporte" runat="server" /><br />
    Posiciones: <asp:TextBox id="txtPosiciones" runat="server" /><br />
    Nombre columnas: <asp:TextBox id="txtNombreColumnas" runat="server" /><br />
    Bodega: <asp:TextBox id="txtIDBodega" runat="server" /><br />
    Nombre bodega: <asp:TextBox id="txtNombreBodega" runat="server" /><br />
    Compañía: <asp:TextBox id="txtIDCompania" runat="server" /><br />
    Nombre compañía: <asp:TextBox id="txtNombreCompania" runat="server" /><br />
    Estado de inventario: <asp:TextBox id="txtIDEstadoInventario" runat="server" /><br />
    Nombre estado inventario: <asp:TextBox id="txtNombreEstadoInventario" runat="server" /><br />
    Ubicación: <asp:TextBox id="txtIDUbicacion" runat="server" /><br />
    Total diferencia: <asp:TextBox id="txtTotalCantidad" runat="server" /><br />
    Total inicial: <asp:TextBox id="txtTotalCantidadS" runat="server" /><br />
    Total final: <asp:TextBox id="txtTotalCantidadC" runat="server" /><br />
    Producto: <asp:TextBox id="txtIDProducto" runat="server" /><br />
    Nombre producto: <asp:TextBox id="txtNombreProducto" runat="server" /><br />
    Tipo de producto: <asp:TextBox id="txtIDTipoProducto" runat="server" /><br />
    Nombre tipo: <asp:TextBox id="txtNombreTipo" runat="server" /><br />
    División: <asp:TextBox id="txtIDDivisionProducto" runat="server" /><br />
    Nombre división: <asp:TextBox id="txtNombreDivision" runat="server" /><br />
    Grupo: <asp:TextBox id="txtIDGrupoProducto" runat="server" /><br />
    Nombre grupo: <asp:TextBox id="txtNombreGrupo" runat="server" /><br />
    Familia: <asp:TextBox id="txtIDFamiliaProducto" runat="server" /><br />
    Nombre familia: <asp:TextBox id="txtNombreFamilia" runat="server" /><br />
    Línea de venta: <asp:TextBox id="txtIDLineaVenta" runat="server" /><br />
    Nombre línea de venta: <asp:TextBox id="txtNombreLineaVenta" runat="server" /><br />
    Cantidades: <asp:RadioButtonList id="rblOpcion1" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1">Inicial</asp:ListItem>
        <asp:ListItem Value="2">Final</asp:ListItem>
        <asp:ListItem Value="3" Selected="True">Diferencia</asp:ListItem>
    </asp:RadioButtonList>
    Agrupado: <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True">
        <asp:ListItem Value="1" Selected="True">Por ubicación</asp:ListItem>
        <asp:ListItem Value="2">Por producto</asp:ListItem>
    </asp:RadioButtonList>
    Fecha inicial: <asp:TextBox id="txtFechaInicial" runat="server" /><br />
    Fecha final: <asp:TextBox id="txtFechaFinal" runat="server" /><br />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="NombreBodega" HeaderText="NombreBodega" />
            <asp:BoundColumn DataField="IDUbicacion" HeaderText="IDUbicacion" />
            <asp:BoundColumn DataField="IDNave" HeaderText="IDNave" />
            <asp:BoundColumn DataField="IDPasillo" HeaderText="IDPasillo" />
            <asp:BoundColumn DataField="IDLado" HeaderText="IDLado" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="FechaHora" HeaderText="FechaHora" />
            <asp:BoundColumn DataField="NombreEstadoInventario" HeaderText="NombreEstadoInventario" />
            <asp:BoundColumn DataField="NombreCompania" HeaderText="NombreCompania" />
            <asp:BoundColumn DataField="CantidadSis" HeaderText="CantidadSis" />
            <asp:BoundColumn DataField="CantidadCC" HeaderText="CantidadCC" />
            <asp:BoundColumn DataField="Diferencia" HeaderText="Diferencia" />
        </Columns>
    </asp:DataGrid>
    <asp:Label id="lblUsuario" runat="server" /><br />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdMotivoAjuste" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=MotivoAjuste', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdUbicacion" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_UbicacionDatos.aspx?IDBodega=' + document.Form1.txtIDBodega.value, 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="..." id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'Seleccion', 'width=500,height=500,scrollbars=yes')" />
    <input type="button" value="Fecha inicial" id="cmdFechaInicial" runat="server" />
    <input type="button" value="Fecha final" id="cmdFechaFinal" runat="server" />
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Configuracion" id="cmdConfiguracion" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="window.close()" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="window.close()" />
</form>
</body>
</html>
