<%@ Page Language="C#" AutoEventWireup="false" Inherits="LORSANIX.inv_ExistenciaProdEdoCal" %>
<html>
<head><title>Existencias por producto y estado de calidad</title></head>
<body>
<form id="Form1" runat="server">
    <asp:Label id="lblUsuario" runat="server" />
    <asp:Label id="lblTimeStamp" runat="server" />
    <asp:Label id="lblSort" runat="server" style="display:none" />
    Compañía <asp:TextBox id="txtIDCompania" runat="server" />
    <asp:TextBox id="txtNombreCompania" runat="server" />
    Bodega <asp:TextBox id="txtBodegaID" runat="server" />
    <asp:TextBox id="txtBodegaDesc" runat="server" />
    <input type="button" value="..." id="cmdBodega" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=Bodega', 'Bodega', 'width=600,height=500,scrollbars=yes')" />
    Tipo de producto <asp:TextBox id="txtIDTipoProducto" runat="server" />
    <asp:TextBox id="txtNombreTipo" runat="server" />
    <input type="button" value="..." id="cmdTipo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=TipoProducto', 'TipoProducto', 'width=600,height=500,scrollbars=yes')" />
    División <asp:TextBox id="txtIDDivisionProducto" runat="server" />
    <asp:TextBox id="txtNombreDivision" runat="server" />
    <input type="button" value="..." id="cmdDivision" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=DivisionProducto', 'DivisionProducto', 'width=600,height=500,scrollbars=yes')" />
    Grupo <asp:TextBox id="txtIDGrupoProducto" runat="server" />
    <asp:TextBox id="txtNombreGrupo" runat="server" />
    <input type="button" value="..." id="cmdGrupo" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=GrupoProducto', 'GrupoProducto', 'width=600,height=500,scrollbars=yes')" />
    Familia <asp:TextBox id="txtIDFamiliaProducto" runat="server" />
    <asp:TextBox id="txtNombreFamilia" runat="server" />
    <input type="button" value="..." id="cmdFamilia" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=FamiliaProducto', 'FamiliaProducto', 'width=600,height=500,scrollbars=yes')" />
    Línea de venta <asp:TextBox id="txtIDLineaVenta" runat="server" />
    <asp:TextBox id="txtNombreLineaVenta" runat="server" />
    <input type="button" value="..." id="cmdLinea" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EntidadIDNom.aspx?Entidad=LineaVenta', 'LineaVenta', 'width=600,height=500,scrollbars=yes')" />
    Producto <asp:TextBox id="txtIDProducto" runat="server" />
    <asp:TextBox id="txtNombreProducto" runat="server" />
    <input type="button" value="..." id="cmdProducto" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_Producto.aspx', 'Producto', 'width=600,height=500,scrollbars=yes')" />
    Estado de calidad <asp:TextBox id="txtIDEstadoCalidad" runat="server" />
    <asp:TextBox id="txtNombreEstadoCalidad" runat="server" />
    <input type="button" value="..." id="cmdEstadoCalidad" runat="server" onclick="window.open('/LORSANIX/Catalogos/comm_EstadoCalidad.aspx', 'EstadoCalidad', 'width=600,height=500,scrollbars=yes')" />
    <asp:RadioButtonList id="rblOpcionVista" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Productos ingresados alguna vez</asp:ListItem>
        <asp:ListItem Value="2">Todos los productos</asp:ListItem>
    </asp:RadioButtonList>
    <asp:RadioButtonList id="rblOpcion" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Todos los productos</asp:ListItem>
        <asp:ListItem Value="2">Sin ubicación de andén</asp:ListItem>
        <asp:ListItem Value="3">En ubicación de andén</asp:ListItem>
        <asp:ListItem Value="4">Por lote de proveedor</asp:ListItem>
    </asp:RadioButtonList>
    Inventario <asp:RadioButtonList id="rblOpcionInventario" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Todos</asp:ListItem>
        <asp:ListItem Value="2">Con inventario</asp:ListItem>
        <asp:ListItem Value="3">Sin inventario</asp:ListItem>
    </asp:RadioButtonList>
    Asignado <asp:RadioButtonList id="rblOpcionAsignado" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Todos</asp:ListItem>
        <asp:ListItem Value="2">Con asignado</asp:ListItem>
        <asp:ListItem Value="3">Sin asignado</asp:ListItem>
    </asp:RadioButtonList>
    Disponible <asp:RadioButtonList id="rblOpcionDisponible" runat="server" AutoPostBack="True" Enabled="False">
        <asp:ListItem Value="1" Selected="True">Todos</asp:ListItem>
        <asp:ListItem Value="2">Con disponible</asp:ListItem>
        <asp:ListItem Value="3">Sin disponible</asp:ListItem>
    </asp:RadioButtonList>
    <input type="submit" value="Aplicar filtro" id="cmdAplicaFiltro" runat="server" />
    <input type="button" value="Imprimir" id="cmdImprimir1" runat="server" onclick="window.print()" />
    <input type="button" value="Cerrar" id="cmdCerrar" runat="server" onclick="history.back()" />
    <asp:DataGrid id="DGDatos" runat="server" AutoGenerateColumns="False" AllowSorting="True" ShowFooter="True">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" SortExpression="IDBodega" />
            <asp:BoundColumn DataField="NombreB" HeaderText="NombreB" SortExpression="Nombre" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" SortExpression="IDProducto" />
            <asp:BoundColumn DataField="NombreP" HeaderText="NombreP" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" SortExpression="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEC" HeaderText="NombreEC" />
            <asp:BoundColumn DataField="Inventario" HeaderText="Inventario" />
            <asp:BoundColumn DataField="Asignado" HeaderText="Asignado" />
            <asp:BoundColumn DataField="Disponible" HeaderText="Disponible" />
        </Columns>
    </asp:DataGrid>
    <asp:DataGrid id="DGDatosLote" runat="server" AutoGenerateColumns="False" Visible="False">
        <Columns>
            <asp:BoundColumn DataField="IDBodega" HeaderText="IDBodega" />
            <asp:BoundColumn DataField="IDProducto" HeaderText="IDProducto" />
            <asp:BoundColumn DataField="NombreProducto" HeaderText="NombreProducto" />
            <asp:BoundColumn DataField="IDEstadoCalidad" HeaderText="IDEstadoCalidad" />
            <asp:BoundColumn DataField="NombreEstadoCalidad" HeaderText="NombreEstadoCalidad" />
            <asp:BoundColumn DataField="LoteProveedor" HeaderText="LoteProveedor" />
            <asp:BoundColumn DataField="Cantidad" HeaderText="Cantidad" />
        </Columns>
    </asp:DataGrid>
    <asp:TextBox id="txtTotalInventario" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalAsignado" runat="server" style="display:none" />
    <asp:TextBox id="txtTotalDisponible" runat="server" style="display:none" />
    <input type="button" value="Cerrar" id="cmdCerrar2" runat="server" onclick="history.back()" />
</form>
</body>
</html>
